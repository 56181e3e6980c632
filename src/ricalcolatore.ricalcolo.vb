' Recalculates a bank current account and shows the results in WinForms grids. ricalcolo checks
' the account, parameters and licence, clears every result array, and rebuilds a working movement
' list from the account and the configured storni. It then walks the consistent quarters in order,
' booking recalculated debit interest, CMS, expenses and credit interest. When m_calcola_extra is
' set, it first lets positive remittances pay earlier residual charges through
' Gestisci_rimesse_solutorie. Afterwards it derives the usury adjustments, the lire conversions,
' the overall and per-quarter running balances and the available-balance lists, and sets
' m_calcolato only when every step succeeded. The grid methods read the arrays that ricalcolo
' fills and write through the shared m_DataGrid, m_row_index and m_col_index cursor via
' Aggiungi_riga and Scrivi_cella, so they show meaningful figures only after a successful
' ricalcolo.
Imports System.Windows.Forms
Imports CG_SQL
Imports System.Data.SqlTypes
Imports System.Drawing.Color
Imports CG_Parametri
Imports System.Drawing

Partial Public Class ricalcolatore
    Implements IDisposable


    ''' <summary>
    ''' Aggiorna la griglia mostrando gli interessi ricalcolati
    ''' </summary>
    ''' <param name="l_DataGrid">Griglia di destinazione</param>
    ''' <param name="l_anno">Anno considerato</param>
    ''' <param name="l_quarto">Trimestre considerato</param>
    ''' <param name="l_tipo_valuta">Tipo di valuta</param>
    Public Sub Aggiorna_Griglia_Residui_Competenze(ByVal l_DataGrid As DataGridView, ByVal l_anno As Integer, ByVal l_quarto As Byte, ByVal l_tipo_valuta As Byte)
        ' Every four-slot array in this method uses the same order: 0 bank intra fido, 1 bank
        ' extra fido, 2 recalculated intra fido, 3 recalculated extra fido, matching labels 0-3 in
        ' intestazioni_colonne. These three hold the starting amounts (dare minus avere, as stored
        ' by ricalcolo) for debit interest, CMS and expenses.
        Dim valore_iniziale(3) As Long
        Dim valore_iniziale_cms(3) As Long
        Dim valore_iniziale_storni(3) As Long
        ' Each slot receives a Clone of the stored row. Converting to lire or clearing a slot here
        ' therefore works on the copy and leaves the class arrays, which other grids and later
        ' remittance payments read, as ricalcolo left them.
        Dim competenze_disponibili(3) As riga_movimenti
        Dim competenze_disponibili_cms(3) As riga_movimenti
        Dim competenze_disponibili_storni(3) As riga_movimenti
        Dim nome As String
        Dim numero_colonne As Integer
        ' Six labels: 0-3 name the per-slot rows of each section, and 4-5 name the vertical-scan
        ' rows that pair bank slot n with recalculated slot n+2.
        Dim intestazioni_colonne(5) As String
        Dim Stile_riga_totale As DataGridViewCellStyle
        ' Running totals that are reset to zero after each Totale row. extra_fido sums avere minus
        ' dare of the rows shown, giving the DARE/AVERE total. intra_fido sums the VALORE INIZIALE
        ' column.
        Dim extra_fido As Long
        Dim intra_fido As Long


        'Ritorna se la griglia non è correttamente passata
        If IsNothing(l_DataGrid) Then Exit Sub

        'Assegna le competenze disponibili
        If Not IsNothing(m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(0) = m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(0) = Nothing
        If Not IsNothing(m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(1) = m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(2) = m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(3) = m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(3) = Nothing

        'Assegna le competenze CMS
        If Not IsNothing(m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(0) = m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(0) = Nothing
        If Not IsNothing(m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(1) = m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(2) = m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(3) = m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(3) = Nothing

        'Assegna le spese/storni bancarie
        If Not IsNothing(m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(0) = m_competenze_banca(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(0) = Nothing
        If Not IsNothing(m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(1) = m_competenze_banca_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(2) = m_competenze(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(3) = m_competenze_extra(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(3) = Nothing

        'Assegna l'ammontare dei valori iniziali nella contabilità
        valore_iniziale(0) = m_competenze_banca_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)
        valore_iniziale(1) = m_competenze_banca_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)
        valore_iniziale(2) = m_competenze_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)
        valore_iniziale(3) = m_competenze_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.debitori)

        'Assegna l'ammontare dei valori iniziali nella contabilità
        valore_iniziale_cms(0) = m_competenze_banca_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(1) = m_competenze_banca_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(2) = m_competenze_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(3) = m_competenze_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_storni(0) = m_competenze_banca_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(1) = m_competenze_banca_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(2) = m_competenze_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(3) = m_competenze_extra_iniziale(l_anno - ANNO_OFFSET, l_quarto - 1, indice_competenza.spese)

        'Converte l'ammontare dei valori iniziali nella contabilità nella valuta richiesta
        If l_tipo_valuta = tipo_valuta.lira Then
            For n = 0 To 3
                riga_movimenti.Converti_Euro2Lira(valore_iniziale(n))
                riga_movimenti.Converti_Euro2Lira(valore_iniziale_cms(n))
                riga_movimenti.Converti_Euro2Lira(valore_iniziale_storni(n))
            Next
        End If

        'Memorizza solo le opzioni relative
        m_DataGrid = l_DataGrid
        m_tipo_valuta = l_tipo_valuta

        'Imposta lo stile delle righe con i totali
        Stile_riga_totale = New DataGridViewCellStyle
        Stile_riga_totale.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        'Pulisce la griglia
        Pulisci_Griglia(l_DataGrid)
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        '*******************************************************************
        'Stampa l'analisi degli interessi ricalcolati in regime SCF
        If Not m_calcola_extra Then
            'Imposta le colonne della tabella creando una sola colonna
            Dim NewColumn As DataGridViewTextBoxColumn
            ' Reached only when m_calcola_extra is off. ricalcolo copies the bank competences and
            ' computes every starting value only in that mode, so there is no intra/extra split to
            ' show. A single fill column carries the notice, and the method returns.
            NewColumn = New DataGridViewTextBoxColumn
            NewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            NewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            m_DataGrid.Columns.Add(NewColumn)
            NewColumn = Nothing

            'Comunica la mancata ripartizione tra intra/extra fido
            Aggiungi_riga()
            Aggiungi_riga()
            Scrivi_cella("Ripartizione intra/extra fido non determinata nell'ultimo ricalcolo", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            'Esce dalla procedura
            Exit Sub
        End If

        '*******************************************************************
        'Imposta l'intestazione dell analisi
        Dim nuova_colonna As DataGridViewTextBoxColumn
        ' Eight columns: row label, operation date, value date, DARE, AVERE, then the two text
        ' columns, then starting value, in the same order as the header row written below. Columns
        ' 2-5 and 8 get an 80-pixel minimum; columns 6 and 7 get 170 and 250.
        numero_colonne = 8
        For i = 1 To numero_colonne
            'Crea una nuova colonna
            nuova_colonna = New DataGridViewTextBoxColumn
            nuova_colonna.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            nuova_colonna.SortMode = DataGridViewColumnSortMode.NotSortable
            If i = 2 Or i = 3 Then 'Data
                nuova_colonna.Width = 80
                nuova_colonna.MinimumWidth = 80
            ElseIf i = 4 Or i = 5 Or i = 8 Then 'Valuta
                nuova_colonna.Width = 80
                nuova_colonna.MinimumWidth = 80
            ElseIf i = 6 Then 'Nota
                nuova_colonna.Width = 170
                nuova_colonna.MinimumWidth = 170
            ElseIf i = 7 Then 'Descrizione
                nuova_colonna.Width = 250
                nuova_colonna.MinimumWidth = 250
            End If
            m_DataGrid.Columns.Add(nuova_colonna)
            nuova_colonna = Nothing
        Next

        '*******************************************************************
        'Assegna il titolo dell'analisi
        nome = "TRIMESTRE "
        nome = nome & l_quarto.ToString & "-" & l_anno.ToString
        Scrivi_cella(nome, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        'Converte le competenze nel valuta di riferimento
        If m_tipo_valuta = tipo_valuta.lira Then
            For n = 0 To 3
                If Not IsNothing(competenze_disponibili(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili(n))
                If Not IsNothing(competenze_disponibili_cms(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili_cms(n))
                If Not IsNothing(competenze_disponibili_storni(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili_storni(n))
            Next
        End If

        '*******************************************************************
        'Inserisce le intestazioni delle colonne dello schema
        Aggiungi_riga()
        m_DataGrid.Rows(m_row_index).Height *= 2
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("VALORE INIZIALE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        ' Labels 4 and 5 are used only by the vertical-scan rows, through index n + 4 with n being
        ' 0 or 1.
        intestazioni_colonne(0) = "Banca (intra fido)"
        intestazioni_colonne(1) = "Banca (extra fido)"
        intestazioni_colonne(2) = "Ricalcolo (intra fido)"
        intestazioni_colonne(3) = "Ricalcolo (extra fido)"
        intestazioni_colonne(4) = "Illegittime (intra fido)"
        intestazioni_colonne(5) = "Illegittime (extra fido)"

        '*******************************************************************
        'Crea le colonne d'analisi per la scansione SCF orizzontale
        extra_fido = 0
        intra_fido = 0
        Aggiungi_riga()
        Scrivi_cella("ANALISI INTERESSI DEBITORI", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        For n = 0 To 3
            Aggiungi_riga()
            Scrivi_cella(intestazioni_colonne(n), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            If IsNothing(competenze_disponibili(n)) Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(competenze_disponibili(n).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili(n).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili(n).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili(n).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(competenze_disponibili(n).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili(n).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(valore_iniziale(n), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                ' Example: bank intra with dare 120 and avere 0, and bank extra with dare 30 and
                ' avere 0, give extra_fido = -150. The Totale row after slot 1 then shows 150
                ' under DARE and 0 under AVERE.
                extra_fido = extra_fido + competenze_disponibili(n).avere - competenze_disponibili(n).dare
                intra_fido += valore_iniziale(n)
            End If
            ' In orizzontale mode the slot is cleared after printing. The pairing block below runs
            ' only in verticale mode, where the slots are still filled and can be paired.
            If m_parametri.scansione_competenze = tipo_scansione_competenze.orizzontale Then competenze_disponibili(n) = Nothing
            ' A Totale row closes the bank pair after slot 1 and the recalculated pair after slot
            ' 3. A net total that is zero or positive goes under AVERE; a negative one goes under
            ' DARE as a positive number. The starting-value sum goes in the last column.
            If n = 1 Or n = 3 Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If extra_fido >= 0 Then
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                extra_fido = 0
                intra_fido = 0
            End If
        Next

        '*******************************************************************
        'Crea le colonne d'analisi per la scansione SCA 
        If m_parametri.scansione_competenze = tipo_scansione_competenze.verticale Then
            ' Vertical scan. Row n = 0 pairs bank intra (slot 0) with recalculated intra (slot 2),
            ' and row n = 1 pairs bank extra (slot 1) with recalculated extra (slot 3). The
            ' results build one further Totale row.
            Dim importo As Long
            Dim imp_iniziale As Long

            'Scorre le poste trimestrali
            For n = 0 To 1

                'Scrive le competenze con lo stesso intervallo di valuta
                Aggiungi_riga()
                Scrivi_cella(intestazioni_colonne(n + 4), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

                ' "Nessun dato" appears only when both members of the pair are missing. VB's And
                ' evaluates both IsNothing calls, which is harmless here.
                If IsNothing(competenze_disponibili(n)) And IsNothing(competenze_disponibili(n + 2)) Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    importo = 0
                    imp_iniziale = 0

                    'Somma i due componenti 
                    If Not IsNothing(competenze_disponibili(n)) Then
                        ' importo is the bank row's current avere minus dare plus the recalculated
                        ' starting value; imp_iniziale is the bank starting value minus the
                        ' recalculated one. Example: bank started at 100 in dare, now holds dare
                        ' 40; recalculated start is 30. Then importo = -40 + 30 = -10 (shown as 10
                        ' under DARE) and imp_iniziale = 100 - 30 = 70.
                        importo = competenze_disponibili(n).avere - competenze_disponibili(n).dare
                        imp_iniziale = valore_iniziale(n)
                    End If
                    ' When only the recalculated slot exists, importo is just its starting value
                    ' and imp_iniziale its negative. Example: 30 gives 30 under AVERE and -30 as
                    ' starting value.
                    importo += valore_iniziale(n + 2)
                    imp_iniziale -= valore_iniziale(n + 2)


                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    If importo >= 0 Then
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella(-importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    ' The fixed note lands in the seventh column and imp_iniziale in the last,
                    ' after the blank sixth cell.
                    Scrivi_cella("Comp. banca pagate solo su q.p. illegittima", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(imp_iniziale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    ' Both pairs feed the same totals, so the Totale row below sums the intra and
                    ' extra pairs.
                    extra_fido += importo
                    intra_fido += imp_iniziale
                End If

                'Pulisce la descrizione della voce
                competenze_disponibili(n) = Nothing
                ' Both members are cleared after use, so each row of this block is built from a
                ' fresh pair.
                competenze_disponibili(n + 2) = Nothing
            Next

            'Scrive i totali relativi alle colonne dello schema
            Aggiungi_riga()
            ' Totale row of the vertical block, with the same sign split as the section totals:
            ' positive under AVERE, negative under DARE.
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
            Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If extra_fido >= 0 Then
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            extra_fido = 0
            intra_fido = 0
        End If

        '*******************************************************************
        'Ricalcola la commissione di massimo scoperto (CMS)
        Aggiungi_riga()
        Aggiungi_riga()
        Scrivi_cella("ANALISI CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        For n = 0 To 3
            Aggiungi_riga()
            Scrivi_cella(intestazioni_colonne(n), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            If IsNothing(competenze_disponibili_cms(n)) Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(competenze_disponibili_cms(n).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_cms(n).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_cms(n).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_cms(n).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(competenze_disponibili_cms(n).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_cms(n).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(valore_iniziale_cms(n), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                extra_fido = extra_fido + competenze_disponibili_cms(n).avere - competenze_disponibili_cms(n).dare
                intra_fido += valore_iniziale_cms(n)
            End If
            ' As in the debit section, clearing in orizzontale mode does not affect output, since
            ' the CMS pairing block runs only in verticale mode.
            If m_parametri.scansione_competenze = tipo_scansione_competenze.orizzontale Then competenze_disponibili_cms(n) = Nothing
            If n = 1 Or n = 3 Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If extra_fido >= 0 Then
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                extra_fido = 0
                intra_fido = 0
            End If
        Next

        '*******************************************************************
        'Crea le colonne d'analisi per la scansione SCA 
        If m_parametri.scansione_competenze = tipo_scansione_competenze.verticale Then
            ' CMS pairing block. The formulas match the debit block, using valore_iniziale_cms for
            ' both the bank and the recalculated starting values.
            Dim importo As Long
            Dim imp_iniziale As Long

            'Scorre le poste trimestrali
            For n = 0 To 1

                'Scrive le competenze con lo stesso intervallo di valuta
                Aggiungi_riga()
                Scrivi_cella(intestazioni_colonne(n + 4), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

                If IsNothing(competenze_disponibili_cms(n)) And IsNothing(competenze_disponibili_cms(n + 2)) Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    importo = 0
                    imp_iniziale = 0

                    'Somma i due componenti 
                    If Not IsNothing(competenze_disponibili_cms(n)) Then
                        importo = competenze_disponibili_cms(n).avere - competenze_disponibili_cms(n).dare
                        imp_iniziale = valore_iniziale_cms(n)
                    End If
                    importo += valore_iniziale_cms(n + 2)
                    imp_iniziale -= valore_iniziale_cms(n + 2)


                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    If importo >= 0 Then
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella(-importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("Comp. banca pagate solo su q.p. illegittima", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(imp_iniziale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    extra_fido += importo
                    intra_fido += imp_iniziale
                End If

                'Pulisce la descrizione della voce
                competenze_disponibili_cms(n) = Nothing
                competenze_disponibili_cms(n + 2) = Nothing
            Next

            'Scrive i totali relativi alle colonne dello schema
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
            Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If extra_fido >= 0 Then
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            extra_fido = 0
            intra_fido = 0
        End If

        '*******************************************************************
        'Ricalcola i pagamenti e storni bancari (spese/storni)
        Aggiungi_riga()
        ' Expenses/storni section, built exactly like the two before it from
        ' competenze_disponibili_storni and valore_iniziale_storni.
        Aggiungi_riga()
        Scrivi_cella("ANALISI SPESE/STORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        For n = 0 To 3
            Aggiungi_riga()
            Scrivi_cella(intestazioni_colonne(n), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            If IsNothing(competenze_disponibili_storni(n)) Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(competenze_disponibili_storni(n).data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_storni(n).valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_storni(n).dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_storni(n).avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(competenze_disponibili_storni(n).descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(competenze_disponibili_storni(n).nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(valore_iniziale_storni(n), tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                extra_fido = extra_fido + competenze_disponibili_storni(n).avere - competenze_disponibili_storni(n).dare
                intra_fido += valore_iniziale_storni(n)
            End If
            If m_parametri.scansione_competenze = tipo_scansione_competenze.orizzontale Then competenze_disponibili_storni(n) = Nothing
            If n = 1 Or n = 3 Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If extra_fido >= 0 Then
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                extra_fido = 0
                intra_fido = 0
            End If
        Next

        '*******************************************************************
        'Crea le colonne d'analisi per la scansione SCA 
        If m_parametri.scansione_competenze = tipo_scansione_competenze.verticale Then
            ' Expenses pairing block. The formulas match the debit block, using
            ' valore_iniziale_storni.
            Dim importo As Long
            Dim imp_iniziale As Long

            'Scorre le poste trimestrali
            For n = 0 To 1

                'Scrive le competenze con lo stesso intervallo di valuta
                Aggiungi_riga()
                Scrivi_cella(intestazioni_colonne(n + 4), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

                If IsNothing(competenze_disponibili_storni(n)) And IsNothing(competenze_disponibili_storni(n + 2)) Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("Nessun dato", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    importo = 0
                    imp_iniziale = 0

                    'Somma i due componenti 
                    If Not IsNothing(competenze_disponibili_storni(n)) Then
                        importo = competenze_disponibili_storni(n).avere - competenze_disponibili_storni(n).dare
                        imp_iniziale = valore_iniziale_storni(n)
                    End If
                    importo += valore_iniziale_storni(n + 2)
                    imp_iniziale -= valore_iniziale_storni(n + 2)


                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    If importo >= 0 Then
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella(-importo, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella("Comp. banca pagate solo su q.p. illegittima", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(imp_iniziale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    extra_fido += importo
                    intra_fido += imp_iniziale
                End If

                'Pulisce la descrizione della voce
                competenze_disponibili_storni(n) = Nothing
                competenze_disponibili_storni(n + 2) = Nothing
            Next

            'Scrive i totali relativi alle colonne dello schema
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
            Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            If extra_fido >= 0 Then
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(-extra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(intra_fido, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            extra_fido = 0
            intra_fido = 0
        End If

    End Sub


    ''' <summary>
    ''' Ricalcola l'intero conto (trimestri consistenti) con i parametri di ricalcolo. Con controlla_licenza
    ''' la licenza deve consentire il ricalcolo (tipi 3 e 4).
    ''' </summary>
    Public Function ricalcolo(ByVal controlla_licenza As Boolean) As Boolean
        ' The flag is cleared first, so every early return or caught exception below leaves it
        ' False. Aggiorna_Griglia_Confronto_Creditori refuses to draw while it is False.
        m_calcolato = False

        'controlli preliminari
        If IsNothing(m_conto) OrElse IsNothing(m_parametri) Then
            ' Each precondition failure shows its message only outside silent mode and returns
            ' False before any result array is touched, so results from an earlier successful run
            ' stay in place until the Try block clears them.
            If Not m_silent_mode Then MsgBox(MSG0x9F01, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        End If
        ' A bank calculator is required because the period thresholds, the bank competence copies
        ' and the possible re-run of the bank calculation all come from it.
        If IsNothing(m_calcolatore_banca) Then
            If Not m_silent_mode Then MsgBox(MSG0x9F07, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        End If
        ' Both the account's consistency check and a non-empty list of consistent quarters are
        ' required; the quarter loop and the k = -1 balance window both index lista_trimestri(0).
        If Not m_conto.IsConsistente Then
            If Not m_silent_mode Then MsgBox(MSG0x9F02, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        End If
        ' The list is read here only to check that it is not empty. It is read again after
        ' Associa_competenze, which can update the account.
        Dim lista_trimestri As List(Of dati_trimestre) = m_conto.lista_trimestri_consistenti
        If IsNothing(lista_trimestri) OrElse lista_trimestri.Count = 0 Then
            If Not m_silent_mode Then MsgBox(MSG0x9F03, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        End If

        'licenza: il ricalcolo e' concesso ai tipi 3 e 4
        If controlla_licenza Then
            ' Licence check, used only when controlla_licenza is set. Licenza_valida must succeed
            ' and report a type of at least 3; otherwise the text it returned is appended to the
            ' error message.
            Dim messaggio As String = "", tipo As Byte = 0
            If Not funzioni_generali.Licenza_valida(messaggio, tipo) OrElse tipo < 3 Then
                If Not m_silent_mode Then MsgBox(MSG0x9F08 & messaggio, MsgBoxStyle.Critical, MSG0x0000)
                Return False
            End If
        End If

        ' Overflow is caught apart from every other exception so each shows its own message. Both
        ' paths return False with m_calcolato still False, even though some arrays may already
        ' have been partly rebuilt.
        Try
            '----- azzeramento dei risultati precedenti -----
            Array.Clear(m_capitalizzazioni_creditori, 0, m_capitalizzazioni_creditori.Length)
            ' Array.Clear sets reference slots to Nothing and Long slots to zero. The grids and
            ' the remittance payments read these arrays, so without this step values from a
            ' previous run would mix with the new ones.
            Array.Clear(m_capitalizzazioni_debitori, 0, m_capitalizzazioni_debitori.Length)
            Array.Clear(m_capitalizzazioni_CMS, 0, m_capitalizzazioni_CMS.Length)
            Array.Clear(m_capitalizzazioni_spese, 0, m_capitalizzazioni_spese.Length)
            Array.Clear(m_competenze, 0, m_competenze.Length)
            Array.Clear(m_competenze_extra, 0, m_competenze_extra.Length)
            Array.Clear(m_competenze_banca, 0, m_competenze_banca.Length)
            Array.Clear(m_competenze_banca_extra, 0, m_competenze_banca_extra.Length)
            Array.Clear(m_competenze_iniziale, 0, m_competenze_iniziale.Length)
            Array.Clear(m_competenze_extra_iniziale, 0, m_competenze_extra_iniziale.Length)
            Array.Clear(m_competenze_banca_iniziale, 0, m_competenze_banca_iniziale.Length)
            Array.Clear(m_competenze_banca_extra_iniziale, 0, m_competenze_banca_extra_iniziale.Length)
            Array.Clear(m_dettagli_creditori, 0, m_dettagli_creditori.Length)
            Array.Clear(m_scalare_trimestre, 0, m_scalare_trimestre.Length)
            Array.Clear(m_postergati_trimestre, 0, m_postergati_trimestre.Length)
            Array.Clear(m_saldo_finale_trimestre, 0, m_saldo_finale_trimestre.Length)
            Array.Clear(creditori_precedenti_LUT, 0, creditori_precedenti_LUT.Length)
            Array.Clear(debitori_precedenti_LUT, 0, debitori_precedenti_LUT.Length)
            Array.Clear(CMS_precedenti_LUT, 0, CMS_precedenti_LUT.Length)
            Array.Clear(debitori_precedenti_extra_LUT, 0, debitori_precedenti_extra_LUT.Length)
            Array.Clear(CMS_precedenti_extra_LUT, 0, CMS_precedenti_extra_LUT.Length)
            ' The currency marker of all 201 x 4 capitalisation slots goes back to euro. Only lire
            ' quarters are switched to VALUTA_LIRE near the end of the run.
            For i As Integer = 0 To 200
                For j As Integer = 0 To 3
                    m_capitalizzazioni_valuta(i, j) = VALUTA_EURO
                Next
            Next
            ' The tax credit is accumulated by contabilizza_periodo during the quarter loop, so it
            ' must start from zero. The two available-balance lists are rebuilt only when
            ' m_calcola_extra is set.
            m_credito_imposta = 0
            m_postergati_complessivi = 0
            m_disponibile_banca_complessivo = Nothing
            m_disponibile_rettificato_complessivo = Nothing
            ' Remittances from the previous run are disposed and the list dropped. It is recreated
            ' only when m_calcola_extra is set, so it stays Nothing otherwise.
            If Not IsNothing(m_rimesse_solutorie) Then
                For Each rimessa As rimessa_solutoria In m_rimesse_solutorie
                    rimessa.Dispose()
                Next
                m_rimesse_solutorie.Clear()
                m_rimesse_solutorie = Nothing
            End If
            'le competenze ricalcolate dei trimestri sono riprese da zero
            For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati()
                ' The reset covers every allocated quarter, not only the consistent ones, so no
                ' quarter keeps recalculated competences from an earlier run.
                trimestre.Reset_competenze_ricalcolo()
            Next

            '----- tassi, fidi e periodi -----
            Dim l_lista_fidi As List(Of riga_condizioni_competenza) = Nothing
            ' setup_tassi_fidi fills l_lista_fidi; a non-zero return counts as failure. The same
            ' list is later used to re-run the bank calculation and by IsExtraFido when
            ' classifying remittances.
            If setup_tassi_fidi(l_lista_fidi) <> 0 Then Return False

            ' The four period lists (creditori, debitori, CMS, spese) are built up to the last
            ' possible date. The creditori threshold and variation flag come from the bank
            ' calculator's parameters; every other option comes from m_parametri.
            Dim ultima_data As Date = m_conto.ultima_data_possibile
            With m_parametri
                dati_ricalcolo.Definisci_periodi(ultima_data, m_lista_periodi_Creditori, m_lista_periodi_Debitori, m_lista_periodi_CMS, m_lista_periodi_Spese, _
                        m_calcolatore_banca.parametri.soglia_passaggio_creditori, m_calcolatore_banca.parametri.capital_variazione_creditori, _
                        .ante_capitalizzazione_creditori, .ante_capitalizzazione_debitori, .ante_capitalizzazione_CMS, .ante_capitalizzazione_spese, _
                        .soglia_capitalizzazione_creditori, .soglia_capitalizzazione_debitori, .soglia_capitalizzazione_CMS, .soglia_capitalizzazione_spese, _
                        .post_capitalizzazione_creditori, .post_capitalizzazione_debitori, .post_capitalizzazione_CMS, .post_capitalizzazione_spese, _
                        .ante_periodo_CMS, .post_periodo_CMS, _
                        .capital_variazione_creditori, .capital_variazione_debitori, .capital_variazione_CMS, .capital_variazione_spese, _
                        .cap_semplice_2013, .cap_annuale_TUB)
            End With

            '----- movimenti: le competenze cartacee della banca sono annullate con la rettifica ricalcolo -----
            Dim l_conto_aggiornato As Boolean
            ' If the association fails, an interactive user may answer No to stop. In silent mode
            ' the AndAlso short-circuits, so the run goes on. The last argument tells the
            ' association whether the bank's credit interest is kept.
            If Not m_conto.Associa_competenze(l_conto_aggiornato, m_silent_mode, m_parametri.calcolo_creditori = tipo_calcolo_creditori.banca_mantenuti) Then
                If Not m_silent_mode AndAlso MsgBox(MSG0x3A07, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then Return False
            End If
            'il conto riaggiornato dall'associazione ha perso i dati del calcolo bancario: se fatto, e' rifatto (come in setup_tassi_fidi)
            If l_conto_aggiornato AndAlso m_calcolatore_banca.IsCalcolato Then
                ' The bank calculation runs with esegui_silente following this object's silent
                ' mode and is then set back to False. If the re-run fails, ricalcolo fails.
                m_calcolatore_banca.esegui_silente = m_silent_mode
                Dim l_banca_rifatta As Boolean = m_calcolatore_banca.calcolo_bancario(False, False, l_lista_fidi)
                m_calcolatore_banca.esegui_silente = False
                If Not l_banca_rifatta Then Return False
            End If
            ' The list of quarters is read again because the association may have updated the
            ' account.
            lista_trimestri = m_conto.lista_trimestri_consistenti
            ' The working list holds clones, so later rectifications, remittance payments and
            ' added capitalisations never alter the account's own movement rows.
            m_movimenti_complessivi = New List(Of riga_movimenti)
            For Each movimento As riga_movimenti In m_conto.lista_movimenti
                m_movimenti_complessivi.Add(movimento.Clone)
            Next
            ' Configured storni join the working list. When the parameters are in lire, each clone
            ' is converted to euro, so the whole calculation runs in one currency.
            For Each storno As riga_movimenti In m_parametri.lista_storni
                Dim l_storno As riga_movimenti = storno.Clone
                If m_parametri.tipo_valuta = tipo_valuta.lira Then riga_movimenti.Converti_Lira2Euro(l_storno)
                m_movimenti_complessivi.Add(l_storno)
            Next
            ' The list is sorted with the operation/value-date comparer. It is sorted again with
            ' the same comparer at the end of every quarter, after new rows are appended.
            m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

            'ex sentenza: competenze della banca, che le rimesse solutorie possono pagare
            If m_calcola_extra Then
                ' In extra mode the bank's competences are cloned so that remittances can reduce
                ' the copies without touching the bank calculator. Their starting value, dare
                ' minus avere, is recorded before any payment.
                For i As Integer = 0 To 200
                    For j As Integer = 0 To 3
                        For q As Integer = 0 To 2
                            If Not IsNothing(m_calcolatore_banca.competenze(i, j, q)) Then
                                m_competenze_banca(i, j, q) = m_calcolatore_banca.competenze(i, j, q).Clone
                                ' Example: a bank row with dare 150 and avere 0 gets starting
                                ' value 150. The residual grid later compares the reduced copy
                                ' against this figure.
                                m_competenze_banca_iniziale(i, j, q) = m_competenze_banca(i, j, q).dare - m_competenze_banca(i, j, q).avere
                            End If
                            If Not IsNothing(m_calcolatore_banca.competenze_extra(i, j, q)) Then
                                m_competenze_banca_extra(i, j, q) = m_calcolatore_banca.competenze_extra(i, j, q).Clone
                                m_competenze_banca_extra_iniziale(i, j, q) = m_competenze_banca_extra(i, j, q).dare - m_competenze_banca_extra(i, j, q).avere
                            End If
                        Next
                    Next
                Next
                ' An empty list is created here; Gestisci_rimesse_solutorie appends one
                ' rimessa_solutoria for each remittance it processes.
                m_rimesse_solutorie = New List(Of rimessa_solutoria)
            End If

            '----- contabilizzazione trimestre per trimestre -----
            Dim idx_creditori As Integer = 0, idx_debitori As Integer = 0, idx_CMS As Integer = 0, idx_spese As Integer = 0
            ' forzati, orfani_cred, orfani_deb and orfani_CMS only collect conditions during the
            ' loop. They are turned into warnings after a successful run.
            Dim forzati As Boolean = False
            Dim orfani_cred As Boolean = False, orfani_deb As Boolean = False, orfani_CMS As Boolean = False
            ' Quarter amounts of expenses and gross credit interest pile up here until
            ' contabilizza_periodo is called for that kind, and are then reset. Quarters where
            ' forza_trimestre_successivo returns True skip the call. Example: expenses of 10 and
            ' 15 in two skipped quarters plus 20 in the booked one pass 45.
            Dim saldo_globale_spese As Long = 0
            Dim saldo_globale_creditori_lordi As Long = 0
            ' With banca_mantenuti, credit interest is not recalculated at all. With
            ' banca_ricapitalizzati it is recalculated with mantieni_creditori set.
            Dim contabilizza_cred As Boolean = m_parametri.calcolo_creditori <> tipo_calcolo_creditori.banca_mantenuti
            Dim mantieni_creditori As Boolean = m_parametri.calcolo_creditori = tipo_calcolo_creditori.banca_ricapitalizzati
            Dim num_tipi As Integer = [Enum].GetValues(GetType(tipo_competenza)).Length
            'righe di capitalizzazione gia' riportate nei movimenti, per lista (creditori, debitori, CMS, spese)
            Dim riportate(200, 3, 3) As Integer
            'copia nel conto ricalcolato di ogni capitalizzazione: i pagamenti delle rimesse solutorie vi si riportano
            Dim in_conto As New Dictionary(Of riga_movimenti, riga_movimenti)
            ' The four capitalisation arrays are put in fixed order (creditori, debitori, CMS,
            ' spese). Index c in the loops below and the third dimension of riportate follow this
            ' order.
            Dim capitalizzazioni()(,) As List(Of riga_movimenti) = {m_capitalizzazioni_creditori, m_capitalizzazioni_debitori, m_capitalizzazioni_CMS, m_capitalizzazioni_spese}

            ' riportate counts, for each slot and list, how many capitalisation rows are already
            ' in the movements. in_conto maps each original capitalisation row to its clone in the
            ' working list; Gestisci_rimesse_solutorie copies dare, avere and nota from key to
            ' value after each remittance.
            For k As Integer = 0 To lista_trimestri.Count - 1
                Dim trimestre As dati_trimestre = lista_trimestri(k)
                ' Snapshot of the tax credit, so a message can be raised when this quarter's
                ' bookings increase it. Remittances are handled before this quarter's bookings;
                ' since they only pay quarters strictly before the current one, they never see
                ' this quarter's own competences.
                Dim credito_imposta_prec As Integer = m_credito_imposta

                'ex sentenza: le rimesse solutorie del trimestre pagano le competenze residue dei trimestri precedenti
                If m_calcola_extra Then Gestisci_rimesse_solutorie(trimestre, l_lista_fidi, in_conto)

                'spese del trimestre (le annullate in ricalcolo sono tolte) e creditori originari della banca
                Dim spese_trimestre As Long = trimestre.spese_no_ricalcolo
                Dim creditori_trimestre As Long = 0
                ' Index equal to tasso_credito feeds the gross credit total. Indexes at or beyond
                ' the count of tipo_competenza values count as expenses, except bank interest/CMS
                ' rectifications. Other indexes are ignored. Each contributes avere minus dare.
                For j As Integer = 0 To trimestre.lista_competenze_cartacee.Count - 1
                    With trimestre.lista_competenze_cartacee(j)
                        If j = tipo_competenza.tasso_credito Then
                            creditori_trimestre += .avere - .dare
                        ElseIf j >= num_tipi AndAlso .descrizione <> tipo_operazione.rettifica_interessi_banca AndAlso .descrizione <> tipo_operazione.rettifica_CMS_banca Then
                            spese_trimestre += .avere - .dare
                        End If
                    End With
                Next
                ' Lire quarters are converted to euro before accumulation, so the global totals
                ' stay in one currency.
                If trimestre.tipo_valuta = tipo_valuta.lira Then
                    riga_valori_competenza.Converti_Lira2Euro(spese_trimestre)
                    riga_valori_competenza.Converti_Lira2Euro(creditori_trimestre)
                End If
                saldo_globale_spese += spese_trimestre
                saldo_globale_creditori_lordi += creditori_trimestre

                ' Each quarter books debit interest, CMS, expenses and credit interest in this
                ' order. For each kind the cursor is aligned to the quarter,
                ' forza_trimestre_successivo may postpone the booking, and the four Booleans pick
                ' the kind in the order debitori, creditori, CMS, spese.
                allinea_primo_periodo_utile(idx_debitori, m_lista_periodi_Debitori, trimestre)
                If Not calcolatore_banca.forza_trimestre_successivo(m_lista_periodi_Debitori(idx_debitori), lista_trimestri, k, forzati) Then
                    contabilizza_periodo(m_lista_periodi_Debitori, idx_debitori, lista_trimestri, k, ultima_data, True, False, False, False, _
                                         m_credito_imposta, orfani_cred, orfani_deb, orfani_CMS)
                End If
                allinea_primo_periodo_utile(idx_CMS, m_lista_periodi_CMS, trimestre)
                If Not calcolatore_banca.forza_trimestre_successivo(m_lista_periodi_CMS(idx_CMS), lista_trimestri, k, forzati) Then
                    contabilizza_periodo(m_lista_periodi_CMS, idx_CMS, lista_trimestri, k, ultima_data, False, False, True, False, _
                                         m_credito_imposta, orfani_cred, orfani_deb, orfani_CMS)
                End If
                allinea_primo_periodo_utile(idx_spese, m_lista_periodi_Spese, trimestre)
                If Not calcolatore_banca.forza_trimestre_successivo(m_lista_periodi_Spese(idx_spese), lista_trimestri, k, forzati) Then
                    contabilizza_periodo(m_lista_periodi_Spese, idx_spese, lista_trimestri, k, ultima_data, False, False, False, True, _
                                         m_credito_imposta, orfani_cred, orfani_deb, orfani_CMS, saldo_globale_spese)
                    ' Reset only after a booking call, so postponed quarters keep adding to the
                    ' expense total that the next booking receives.
                    saldo_globale_spese = 0
                End If
                allinea_primo_periodo_utile(idx_creditori, m_lista_periodi_Creditori, trimestre)
                If Not calcolatore_banca.forza_trimestre_successivo(m_lista_periodi_Creditori(idx_creditori), lista_trimestri, k, forzati) Then
                    If contabilizza_cred Then
                        contabilizza_periodo(m_lista_periodi_Creditori, idx_creditori, lista_trimestri, k, ultima_data, False, True, False, False, _
                                             m_credito_imposta, orfani_cred, orfani_deb, orfani_CMS, 0, saldo_globale_creditori_lordi, mantieni_creditori)
                    End If
                    ' The creditori total is reset even when contabilizza_cred is False, so with
                    ' banca_mantenuti the accumulated amount is simply discarded.
                    saldo_globale_creditori_lordi = 0
                End If

                'ex sentenza: valori iniziali delle competenze ricalcolate
                If m_calcola_extra Then
                    ' Starting values of this quarter's recalculated competences, dare minus
                    ' avere. They are taken after the booking, before any later remittance reduces
                    ' the rows.
                    For q As Integer = 0 To 2
                        If Not IsNothing(m_competenze(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q)) Then
                            m_competenze_iniziale(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q) = m_competenze(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q).dare - m_competenze(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q).avere
                        End If
                        If Not IsNothing(m_competenze_extra(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q)) Then
                            m_competenze_extra_iniziale(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q) = m_competenze_extra(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q).dare - m_competenze_extra(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q).avere
                        End If
                    Next
                    'competenze negative (rettifiche): la parte oltre il residuo dei trimestri precedenti va subito in conto
                    If m_parametri.abilita_controllo_rettifiche Then
                        ' A competence whose avere exceeds dare is a net rectification. The part
                        ' above the positive residual of earlier quarters goes straight into the
                        ' movements. Example: net 50 and residual 20 give 30 added; a negative
                        ' residual counts as 0, so all 50 is added.
                        For Each lato As riga_movimenti(,,) In {m_competenze_extra, m_competenze}
                            For q As Integer = 0 To 2
                                Dim c As riga_movimenti = lato(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1, q)
                                If IsNothing(c) OrElse c.avere - c.dare <= 0 Then Continue For
                                Dim avere_in_conto As Long = c.avere - c.dare - Math.Max(Calcola_Residuo_Rettifica(lato, trimestre.anno - ANNO_OFFSET, CByte(trimestre.quarto - 1), q), 0)
                                If avere_in_conto > 0 Then m_movimenti_complessivi.Add(Paga_Residuo_Rettifica(c, avere_in_conto, trimestre.anno - ANNO_OFFSET, CByte(trimestre.quarto - 1)))
                            Next
                        Next
                    End If
                End If

                'le nuove capitalizzazioni entrano nel conto ricalcolato
                For c As Integer = 0 To 3
                    ' Capitalisations produced by this quarter's bookings enter the working list.
                    ' Every slot is rescanned, but riportate starts each list after the rows
                    ' already copied, so each row is added exactly once.
                    For i As Integer = 0 To 200
                        For j As Integer = 0 To 3
                            If Not IsNothing(capitalizzazioni(c)(i, j)) Then
                                For r As Integer = riportate(i, j, c) To capitalizzazioni(c)(i, j).Count - 1
                                    in_conto(capitalizzazioni(c)(i, j)(r)) = capitalizzazioni(c)(i, j)(r).Clone
                                    m_movimenti_complessivi.Add(in_conto(capitalizzazioni(c)(i, j)(r)))
                                Next
                                riportate(i, j, c) = capitalizzazioni(c)(i, j).Count
                            End If
                        Next
                    Next
                Next
                ' The list is sorted again because new rows were appended at the end and the next
                ' quarter's passes expect chronological order.
                m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

                ' The message is raised for each quarter whose bookings increased the tax credit.
                If m_credito_imposta > credito_imposta_prec AndAlso Not m_silent_mode Then
                    MsgBox(MSG0x9F0B_a & trimestre.quarto.ToString & "-" & trimestre.anno.ToString & MSG0x9F0B_b, MsgBoxStyle.Exclamation, MSG0x0000)
                End If
            Next

            'ex sentenza: conti disponibili della banca e rettificato
            If m_calcola_extra Then
                ' The bank list is built from the account's own movements without the
                ' recalculation rectification. The rectified list is built from the working list
                ' with it.
                m_disponibile_banca_complessivo = Crea_disponibile(m_conto.lista_movimenti, True)
                m_disponibile_rettificato_complessivo = Crea_disponibile(m_movimenti_complessivi, False)
            End If

            '----- rettifiche di usura per trimestre -----
            For Each trimestre As dati_trimestre In lista_trimestri
                ' Usury rectifications per quarter: only storni whose value date equals the
                ' quarter's solar end are summed, by type (interest, CMS, expenses), converted
                ' from lire when the parameters are in lire, and stored in euro.
                Dim rett_interessi As Long = 0, rett_CMS As Long = 0, rett_spese As Long = 0
                For Each storno As riga_movimenti In m_parametri.lista_storni
                    If storno.valuta = dati_trimestre.data_fine_solare(trimestre.anno, trimestre.quarto) Then
                        Dim valore As Long = storno.avere - storno.dare
                        If m_parametri.tipo_valuta = tipo_valuta.lira Then riga_valori_competenza.Converti_Lira2Euro(valore)
                        If storno.IsRettificaUsuraInteressi Then
                            rett_interessi += valore
                        ElseIf storno.IsRettificaUsuraCMS Then
                            rett_CMS += valore
                        ElseIf storno.IsRettificaUsuraSpese Then
                            rett_spese += valore
                        End If
                    End If
                Next
                trimestre.Imposta_dati_usura_ricalcolo_rettifica_interessi(rett_interessi, VALUTA_EURO)
                trimestre.Imposta_dati_usura_ricalcolo_rettifica_CMS(rett_CMS, VALUTA_EURO)
                trimestre.Imposta_dati_usura_ricalcolo_rettifica_spese(rett_spese, VALUTA_EURO)

                'i trimestri in lire tengono competenze e capitalizzazioni ricalcolate nella propria valuta
                If trimestre.tipo_valuta = tipo_valuta.lira Then
                    ' Lire quarters get their recalculated competences, global competences, usury
                    ' data and capitalisations converted back to lire. The marker at the end
                    ' records which capitalisation slots are in lire.
                    dati_competenze.Converti_Euro2Lira(trimestre.lista_competenze_ricalcolo)
                    For Each globale As dati_competenze In {trimestre.competenza_globale_Deb_ricalcolo, trimestre.competenza_globale_CMS_ricalcolo, trimestre.competenza_globale_Cred_ricalcolo}
                        If Not IsNothing(globale) Then dati_competenze.Converti_Euro2Lira(globale)
                    Next
                    trimestre.Aggiorna_valuta_dati_usura_ricalcolo(VALUTA_LIRE)
                    For c As Integer = 0 To 3
                        If Not IsNothing(capitalizzazioni(c)(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
                            'copie: le stesse righe restano in euro nelle competenze (ex sentenza)
                            capitalizzazioni(c)(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = capitalizzazioni(c)(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1).ConvertAll(Function(r) r.Clone)
                            riga_movimenti.Converti_Euro2Lira(capitalizzazioni(c)(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1))
                        End If
                    Next
                    ' The marker lets readers of the capitalisation arrays know that this slot now
                    ' holds lire copies, while the other slots reset at the start remain in euro.
                    m_capitalizzazioni_valuta(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = VALUTA_LIRE
                End If
            Next

            '----- scalare complessivo (k = -1) e scalari trimestrali dai movimenti ricalcolati -----
            Dim l_ordinati As New List(Of riga_movimenti)(m_movimenti_complessivi)
            ' The balance sheets use the date chosen in the parameters: value date, availability
            ' date, or operation date otherwise. The same choice picks the comparer for the sorted
            ' copy and the date selector used to classify movements.
            Dim data_ordinamento As Func(Of riga_movimenti, Date)
            If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                l_ordinati.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
                data_ordinamento = Function(m As riga_movimenti) m.valuta
            ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                l_ordinati.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilità)
                data_ordinamento = Function(m As riga_movimenti) m.data_disponibilità
            Else
                l_ordinati.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazione)
                data_ordinamento = Function(m As riga_movimenti) m.data
            End If
            ' k = -1 builds the whole-account sheet; k = 0..Count-1 builds one sheet per
            ' consistent quarter.
            For k As Integer = -1 To lista_trimestri.Count - 1
                Dim data_iniziale, data_finale As Date
                If k < 0 Then
                    data_iniziale = dati_trimestre.data_inizio_contabile(lista_trimestri(0).anno, lista_trimestri(0).quarto)
                    ' The overall window starts at the accounting start of the first quarter, or
                    ' earlier if the first sorted movement precedes it, and ends at the last
                    ' possible date.
                    If l_ordinati.Count > 0 AndAlso data_ordinamento(l_ordinati(0)) < data_iniziale Then data_iniziale = data_ordinamento(l_ordinati(0))
                    data_finale = ultima_data
                Else
                    data_iniziale = dati_trimestre.data_inizio_contabile(lista_trimestri(k).anno, lista_trimestri(k).quarto)
                    data_finale = dati_trimestre.data_fine_solare(lista_trimestri(k).anno, lista_trimestri(k).quarto)
                    ' A quarter window runs from accounting start to solar end, cut at the last
                    ' possible date for the final quarter.
                    If data_finale > ultima_data Then
                        data_finale = ultima_data
                    End If
                End If
                Dim saldo_iniziale As Long = 0
                Dim postergati As Long = 0
                Dim l_sub_movimenti As New List(Of riga_movimenti)
                ' Before the window, a movement goes into the opening balance. Inside, it goes
                ' into the sheet. After the window, it counts as postponed: always for the overall
                ' sheet, and for a quarter only if its operation date falls in that quarter's
                ' solar range. Every amount includes rettifica_ricalcolo.
                For Each movimento As riga_movimenti In l_ordinati
                    Dim data_mov As Date = data_ordinamento(movimento)
                    If data_mov < data_iniziale Then
                        saldo_iniziale += movimento.avere - movimento.dare + movimento.rettifica_ricalcolo
                    ElseIf data_mov <= data_finale Then
                        l_sub_movimenti.Add(movimento)
                    ElseIf (k < 0 OrElse (movimento.data >= dati_trimestre.data_inizio_solare(lista_trimestri(k).anno, lista_trimestri(k).quarto) _
                                                                        AndAlso movimento.data <= dati_trimestre.data_fine_solare(lista_trimestri(k).anno, lista_trimestri(k).quarto))) Then
                        'movimenti con data successiva alla fine (del trimestre)
                        postergati += movimento.avere - movimento.dare + movimento.rettifica_ricalcolo
                    End If
                Next
                ' Each builder receives the movements of the window, the opening balance and the
                ' window dates, and returns the sheet through l_scalare.
                Dim l_scalare As List(Of riga_scalare) = Nothing
                If m_parametri.ordinamento_data = tipo_ordinamento_data.data_valuta Then
                    Crea_scalare_periodo_valuta(l_scalare, l_sub_movimenti, saldo_iniziale, data_iniziale, data_finale)
                ElseIf m_parametri.ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
                    Crea_scalare_periodo_disponibilità(l_scalare, l_sub_movimenti, saldo_iniziale, data_iniziale, data_finale)
                Else
                    Crea_scalare_periodo_operazione(l_scalare, l_sub_movimenti, saldo_iniziale, data_iniziale, data_finale)
                End If
                If k < 0 Then
                    m_scalare_complessivo = l_scalare
                    m_postergati_complessivi = postergati
                Else
                    m_scalare_trimestre(lista_trimestri(k).anno - ANNO_OFFSET, lista_trimestri(k).quarto - 1) = l_scalare
                    m_postergati_trimestre(lista_trimestri(k).anno - ANNO_OFFSET, lista_trimestri(k).quarto - 1) = postergati
                    ' The final balance of the quarter is read from the last row of the sheet just
                    ' built.
                    m_saldo_finale_trimestre(lista_trimestri(k).anno - ANNO_OFFSET, lista_trimestri(k).quarto - 1) = l_scalare(l_scalare.Count - 1).saldi
                End If
            Next

            '----- avvisi -----
            If Not m_silent_mode Then
                ' Warnings are shown only after a complete run and outside silent mode. Orphan
                ' credit and debit cases share one message; orphan CMS cases have their own.
                If forzati Then MsgBox(MSG0x9F06, MsgBoxStyle.Exclamation, MSG0x0000)
                If orfani_cred Or orfani_deb Then MsgBox(MSG0x9F0C, MsgBoxStyle.Exclamation, MSG0x0000)
                If orfani_CMS Then MsgBox(MSG0x9F0D, MsgBoxStyle.Exclamation, MSG0x0000)
            End If

            ' Reached only when every quarter and every sheet was built without an exception.
            m_calcolato = True
            Return True

        Catch ex As OverflowException
            ' Overflow has its own message. Any other exception falls through to the general
            ' handler below.
            If Not m_silent_mode Then MsgBox(MSG0x9F04, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        Catch ex As Exception
            If Not m_silent_mode Then MsgBox(MSG0x9F05, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saldo disponibile (avere - dare, con la rettifica del ricalcolo se non banca) dei movimenti disponibili prima di l_data.
    ''' </summary>
    Private Shared Function Saldo_disponibile(ByVal l_movimenti As List(Of riga_movimenti), ByVal l_data As Date, ByVal l_banca As Boolean) As Long
        ' Sums avere minus dare over movements available strictly before l_data. Example: 200
        ' available on the 1st and -500 on the 5th give -300 for any date after the 5th; on the
        ' 5th itself only 200 counts.
        Saldo_disponibile = 0
        For Each movimento As riga_movimenti In l_movimenti
            ' With l_banca set, rettifica_ricalcolo is left out, giving the balance the bank would
            ' see. Otherwise it is added, giving the rectified balance.
            If movimento.data_disponibilità < l_data Then Saldo_disponibile += movimento.avere - movimento.dare + If(l_banca, 0, movimento.rettifica_ricalcolo)
        Next
    End Function

    ''' <summary>
    ''' Conto disponibile: per ogni movimento in ordine di data disponibilita' una riga con il saldo progressivo,
    ''' l'operazione come nota e l'importo nella rettifica banca o ricalcolo.
    ''' </summary>
    Private Shared Function Crea_disponibile(ByVal l_movimenti As List(Of riga_movimenti), ByVal l_banca As Boolean) As List(Of riga_scalare)
        ' Works on a sorted copy, so the caller's list keeps its order.
        Dim l_ordinati As New List(Of riga_movimenti)(l_movimenti)
        Dim saldo As Long = 0
        Crea_disponibile = New List(Of riga_scalare)
        ' The running balance follows availability date. Each row records the date, the balance
        ' after the movement, and the amount.
        l_ordinati.Sort(AddressOf comparatore.ComparaMovimentiByDataDisponibilità)
        For Each movimento As riga_movimenti In l_ordinati
            ' Example for the rectified list: avere 100 and rettifica -30 give an amount of 70.
            ' The amount goes in the second value slot and the first stays 0; the bank list fills
            ' the first slot instead.
            Dim importo As Long = movimento.avere - movimento.dare + If(l_banca, 0, movimento.rettifica_ricalcolo)
            saldo += importo
            Dim riga As New riga_scalare
            riga.SetEditableData(movimento.data_disponibilità, saldo, If(l_banca, importo, 0), If(l_banca, 0, importo), riga_movimenti.descrizione2stringa(movimento.descrizione))
            Crea_disponibile.Add(riga)
        Next
    End Function

    ''' <summary>
    ''' Ex sentenza: ogni rimessa del trimestre che soddisfa la sua condizione rispetto al fido diventa solutoria e paga
    ''' le competenze residue dei trimestri precedenti (della banca o ricalcolate secondo la prescrizione),
    ''' con scansione orizzontale (per trimestre) o verticale (per competenza, con la riserva del legittimo extrafido).
    ''' La rimessa pagante e' quella del conto ricalcolato, e le competenze ridotte si riportano nelle loro copie in conto (l_in_conto).
    ''' </summary>
    Private Sub Gestisci_rimesse_solutorie(ByVal l_trimestre As dati_trimestre, ByVal l_lista_fidi As List(Of riga_condizioni_competenza), ByVal l_in_conto As Dictionary(Of riga_movimenti, riga_movimenti))
        ' currI and currJ locate the current quarter in the arrays. Only strictly earlier periods
        ' are paid.
        Dim currI As Integer = l_trimestre.anno - ANNO_OFFSET
        Dim currJ As Byte = CByte(l_trimestre.quarto - 1)
        ' Indexed by the same q used as third index of the competence arrays. A False entry skips
        ' that kind in both scan modes.
        Dim pagabili() As Boolean = {m_parametri.paga_debitori, m_parametri.paga_CMS, m_parametri.paga_spese}
        ' The loop iterates a snapshot array, so changes made to m_movimenti_complessivi while
        ' paying do not break the enumeration.
        For Each originale As riga_movimenti In m_movimenti_complessivi.ToArray
            ' Only movements whose operation date lies in this quarter's solar range are
            ' considered.
            If originale.data < dati_trimestre.data_inizio_solare(l_trimestre.anno, l_trimestre.quarto) OrElse _
               originale.data > dati_trimestre.data_fine_solare(l_trimestre.anno, l_trimestre.quarto) Then Continue For
            ' A candidate must bring a positive amount, rectification included, and must not be
            ' marked tipo_rimessa.mai.
            Dim importo As Long = originale.avere - originale.dare + originale.rettifica_ricalcolo
            If importo <= 0 OrElse originale.rimessa = tipo_rimessa.mai Then Continue For

            'condizione della rimessa rispetto al saldo (banca o rettificato) e al fido
            Dim saldo_banca As Long = Saldo_disponibile(m_conto.lista_movimenti, originale.data_disponibilità, True)
            ' Both balances are taken at the remittance's availability date, so the remittance
            ' itself is not included. utilizza_saldo picks which one decides the condition.
            Dim saldo_rettificato As Long = Saldo_disponibile(m_movimenti_complessivi, originale.data_disponibilità, False)
            Dim saldo As Long = If(m_parametri.utilizza_saldo = tipo_utilizza_saldo.banca, saldo_banca, saldo_rettificato)
            ' fido starts at Long.MaxValue. Afterwards the code treats a value still at MaxValue
            ' as no credit line, recording 0 in the rimessa and leaving extrafido_rettificato at
            ' 0.
            Dim fido As Long = Long.MaxValue
            ' IsExtraFido receives the debit as a positive figure (-saldo).
            Dim extra As Boolean = dati_ricalcolo.IsExtraFido(l_lista_fidi, originale.data_disponibilità, -saldo, fido)
            Dim pagabile As Long
            ' saldo_neg_extra needs an extra-fido balance. saldo_neg_intra_extra needs any
            ' negative balance. saldo_pos_saldo_neg_extra rejects only a negative balance within
            ' the line. Any other marking passes.
            Select Case originale.rimessa
                Case tipo_rimessa.saldo_neg_extra
                    If Not extra Then Continue For
                Case tipo_rimessa.saldo_neg_intra_extra
                    If saldo >= 0 Then Continue For
                Case tipo_rimessa.saldo_pos_saldo_neg_extra
                    If saldo < 0 AndAlso Not extra Then Continue For
            End Select
            'la parte solutoria copre lo scoperto oltre il fido, o tutto lo scoperto
            If extra Then
                pagabile = Math.Min(importo, -saldo - fido)
            ElseIf saldo < 0 Then
                pagabile = Math.Min(importo, -saldo)
            Else
                pagabile = importo
            End If

            'competenze pagabili: della banca o ricalcolate, solo extra fido o tutte
            Dim banca As Boolean, solo_extra As Boolean
            ' Before data_prescrizione, rimessa_prescritto chooses bank or recalculated
            ' competences and whether only the extra side is paid. From that date on,
            ' rimessa_decennio chooses; niente skips the remittance, and only recalculated
            ' competences are paid.
            If originale.data < m_parametri.data_prescrizione Then
                banca = m_parametri.rimessa_prescritto = tipo_rimessa_pagata_prescritto.banca_extra Or m_parametri.rimessa_prescritto = tipo_rimessa_pagata_prescritto.banca_tutto
                solo_extra = m_parametri.rimessa_prescritto = tipo_rimessa_pagata_prescritto.banca_extra Or m_parametri.rimessa_prescritto = tipo_rimessa_pagata_prescritto.ricalcolo_extra
            Else
                ' The skip happens before the rimessa object is created, so such remittances are
                ' not added to m_rimesse_solutorie.
                If m_parametri.rimessa_decennio = tipo_rimessa_pagata_decennio.niente Then Continue For
                banca = False
                solo_extra = m_parametri.rimessa_decennio = tipo_rimessa_pagata_decennio.ricalcolo_extra
            End If

            ' The object records the remittance, the quarter, the scan mode, both balances and the
            ' line.
            Dim rimessa As New rimessa_solutoria(originale, l_trimestre.anno, l_trimestre.quarto, m_parametri.scansione_competenze, saldo_banca, saldo_rettificato, If(fido = Long.MaxValue, 0, fido))
            Dim movimento As riga_movimenti = originale
            ' Extra side first, then intra, so within one period extra-fido competences are
            ' visited before intra-fido ones. With solo_extra the intra arrays are left out
            ' entirely.
            Dim lati_banca()(,,) As riga_movimenti = If(solo_extra, {m_competenze_banca_extra}, {m_competenze_banca_extra, m_competenze_banca})
            Dim lati_ricalcolo()(,,) As riga_movimenti = If(solo_extra, {m_competenze_extra}, {m_competenze_extra, m_competenze})
            Dim lati_iniziale()(,,) As Long = If(solo_extra, {m_competenze_extra_iniziale}, {m_competenze_extra_iniziale, m_competenze_iniziale})
            Dim extrafido_rettificato As Long = If(fido = Long.MaxValue, 0, Math.Max(-saldo_rettificato - fido, 0))

            If m_parametri.scansione_competenze = tipo_scansione_competenze.orizzontale Then
                ' Orizzontale: periods go from oldest to the one before the current quarter.
                ' Within a period the code visits each side, then debit interest, CMS and
                ' expenses. This order decides which competences pagabile reaches first.
                For i As Integer = 0 To currI
                    For j As Byte = 0 To 3
                        ' ComparaPeriodi >= 0 means the period is the current one or later. In the
                        ' current year this stops at the current quarter.
                        If comparatore.ComparaPeriodi(i, j, currI, currJ) >= 0 Then Exit For
                        For l As Integer = 0 To lati_ricalcolo.Length - 1
                            For q As Integer = 0 To 2
                                If Not pagabili(q) Then Continue For
                                ' With banca, bank copies are paid alongside their recalculated
                                ' rows; otherwise only recalculated rows are paid.
                                If banca Then
                                    GestisciSolutoriaBanca_1(rimessa, movimento, lati_banca(l)(i, j, q), lati_ricalcolo(l)(i, j, q), pagabile)
                                Else
                                    GestisciSolutoriaRicalcolo(rimessa, movimento, lati_ricalcolo(l)(i, j, q), pagabile)
                                End If
                            Next
                        Next
                    Next
                Next
            Else
                'verticale: per competenza le legittime (ricalcolate) poi le illegittime (eccedenza della banca)
                For q As Integer = 0 To 3
                    ' Verticale: for each kind, legitimate (recalculated) competences of all
                    ' earlier periods are paid first, then the illegitimate bank excess. The
                    ' parameter places the extra-fido capital reservation at the start, before
                    ' legitimate CMS, before illegitimate CMS, or at the end (q = 3).
                    If (q = 0 And m_parametri.pos_extrafido_rettificato = tipo_posizione_extra_rettificato.inizio) Or _
                       (q = 1 And m_parametri.pos_extrafido_rettificato = tipo_posizione_extra_rettificato.prima_CMS_legittime) Or _
                       (q = 3 And m_parametri.pos_extrafido_rettificato = tipo_posizione_extra_rettificato.fine) Then
                        Riserva_extrafido(rimessa, movimento, extrafido_rettificato, pagabile)
                    End If
                    ' q = 3 exists only for the end-position reservation.
                    If q = 3 OrElse Not pagabili(q) Then Continue For
                    ' The illegitimate pass runs only when banca is True. Without it, the
                    ' prima_CMS_illegittime reservation is never reached.
                    For illegittime As Integer = 0 To If(banca, 1, 0)
                        If illegittime = 1 And q = 1 And m_parametri.pos_extrafido_rettificato = tipo_posizione_extra_rettificato.prima_CMS_illegittime Then
                            Riserva_extrafido(rimessa, movimento, extrafido_rettificato, pagabile)
                        End If
                        For i As Integer = 0 To currI
                            For j As Byte = 0 To 3
                                If comparatore.ComparaPeriodi(i, j, currI, currJ) >= 0 Then Exit For
                                For l As Integer = 0 To lati_ricalcolo.Length - 1
                                    ' Legitimate pass: recalculated rows. Illegitimate pass: bank
                                    ' copies, compared with the recalculated starting values.
                                    If illegittime = 0 Then
                                        GestisciSolutoriaRicalcolo(rimessa, movimento, lati_ricalcolo(l)(i, j, q), pagabile)
                                    Else
                                        GestisciSolutoriaBanca_2(rimessa, movimento, lati_banca(l)(i, j, q), lati_iniziale(l)(i, j, q), pagabile)
                                    End If
                                Next
                            Next
                        Next
                    Next
                Next
            End If
            ' After each remittance every in_conto clone takes the original's dare, avere and
            ' nota. The capitalisation rows in the working list thus reflect what was paid, and
            ' later balances see it.
            m_rimesse_solutorie.Add(rimessa)
            For Each competenza As KeyValuePair(Of riga_movimenti, riga_movimenti) In l_in_conto
                competenza.Value.dare = competenza.Key.dare
                competenza.Value.avere = competenza.Key.avere
                competenza.Value.nota = competenza.Key.nota
            Next
        Next
    End Sub

    ''' <summary>
    ''' Riserva_legittimo sulla rimessa: la parte che rientra l'extrafido rettificato e' capitale legittimo restituito.
    ''' </summary>
    Private Sub Riserva_extrafido(ByVal rimessa As rimessa_solutoria, ByVal movimento As riga_movimenti, ByRef extrafido_rettificato As Long, ByRef pagabile As Long)
        ' Riserva_legittimo works out how much of the remittance returns legitimate extra-fido
        ' capital. The ByRef arguments carry the reduced remaining extra fido, and pagabile, into
        ' the next reservation of the same remittance.
        Dim legittimo_pagato As Long
        Riserva_legittimo(movimento, extrafido_rettificato, legittimo_pagato, pagabile)
        ' Example: 500 remaining extra fido with 200 reserved leaves 300 for a later reservation,
        ' and 200 is added to the rimessa's returned capital.
        extrafido_rettificato -= legittimo_pagato
        rimessa.capitale_legittimo_extra_pagato += legittimo_pagato
    End Sub

    ''' <summary>
    ''' Competenze ricalcolate del trimestre: un tipo (5 colonne) o il riassunto di tutti (-1, 8 colonne).
    ''' </summary>
    Public Sub Aggiorna_Griglia_Competenze(ByVal l_DataGrid As DataGridView, ByVal l_trimestre As dati_trimestre, Optional ByVal l_tipo As tipo_competenza = -1)

        ' Nothing is drawn without a grid, valid recalculated competences and a competence list.
        ' Only debit interest, credit interest, CMS or -1 (summary) are accepted. VB's Or
        ' evaluates both operands, so l_trimestre must not be Nothing.
        If IsNothing(l_DataGrid) Or l_trimestre.competenze_ricalcolo_valide = False Then
            Exit Sub
        End If
        If IsNothing(l_trimestre.lista_competenze_ricalcolo) = True Then
            Exit Sub
        End If
        ' Any other tipo_competenza value makes the method return before the grid is touched.
        If l_tipo <> tipo_competenza.tasso_debito And l_tipo <> tipo_competenza.tasso_credito And _
           l_tipo <> tipo_competenza.CMS And l_tipo <> -1 Then
            Exit Sub
        End If
        ' The grid and the quarter's currency go into fields, so the shared writers format this
        ' grid in the quarter's own currency.
        Me.m_DataGrid = l_DataGrid

        Me.m_tipo_valuta = l_trimestre.tipo_valuta

        Me.Pulisci_Griglia(l_DataGrid)

        ' svuoto la griglia e disattivo tutte le impostazioni utente
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = True
            .AllowUserToAddRows = False ' impongo che l'utente non possa aggiungere righe o colonne direttamente
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False ' oscuro le intestazioni delle righe
            .EditMode = DataGridViewEditMode.EditProgrammatically  ' permetto la modifica solo al programma, non all'utente
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO  ' faccio si che le tooltip della cella mi visualizzino l'errore
            ' faccio si che i testi vengano visualizzati in maniera ottimale sulla griglia
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With


        ' ora aggiungo le colonne
        Dim i As Integer
        Dim num_colonne As Integer
        ' The summary uses 8 columns, with the first and fourth at least 180 pixels; a single
        ' competence kind uses 5.
        If l_tipo = -1 Then
            num_colonne = 8 ' (totale 8 colonne)
        Else
            num_colonne = 5 ' (totale 5 colonne)
        End If
        For i = 1 To num_colonne Step 1
            Dim dtgc_tmp As DataGridViewTextBoxColumn
            dtgc_tmp = New DataGridViewTextBoxColumn
            dtgc_tmp.SortMode = DataGridViewColumnSortMode.NotSortable
            If l_tipo = -1 And (i = 1 Or i = 4) Then
                dtgc_tmp.Width = 180
                dtgc_tmp.MinimumWidth = 180
            End If
            Me.m_DataGrid.Columns.Add(dtgc_tmp)
            dtgc_tmp = Nothing
        Next

        ' ora aggiungo le righe: inizio intestazione
        Dim l_testo As String
        Dim conta_competenze_int As Integer
        Dim riga, contatore_pos As Integer
        ' The first pass counts the competences that carry the chosen kind. contatore_pos ends at
        ' the last match and is used when there is exactly one.
        conta_competenze_int = 0
        contatore_pos = 0
        If l_tipo <> -1 Then
            ' verifico quali sono quelle valide per semplicità
            For riga = 0 To l_trimestre.lista_competenze_ricalcolo.Count - 1 Step 1
                ' carico la riga
                Dim competenza As dati_competenze = l_trimestre.lista_competenze_ricalcolo.Item(riga)
                If (l_tipo = tipo_competenza.tasso_debito AndAlso _
                    IsNothing(competenza.interessi_debitori) = False) Or _
                    (l_tipo = tipo_competenza.tasso_credito AndAlso _
                    IsNothing(competenza.interessi_creditori) = False) Or _
                    (l_tipo = tipo_competenza.CMS AndAlso _
                    IsNothing(competenza.CMS) = False) Then
                    conta_competenze_int = conta_competenze_int + 1
                    contatore_pos = riga
                End If
            Next riga
            Me.Aggiungi_riga()
            ' With more than one match, each gets its own row with a period label and its values.
            ' The loop leaves a fresh row open, so RIEPILOGO and the global competence written
            ' after it share that last row.
            If conta_competenze_int > 1 Then
                For Each competenza As dati_competenze In l_trimestre.lista_competenze_ricalcolo
                    ' carico la riga
                    If (l_tipo = tipo_competenza.tasso_debito AndAlso _
                        IsNothing(competenza.interessi_debitori) = False) Or _
                        (l_tipo = tipo_competenza.tasso_credito AndAlso _
                        IsNothing(competenza.interessi_creditori) = False) Or _
                        (l_tipo = tipo_competenza.CMS AndAlso _
                        IsNothing(competenza.CMS) = False) Then
                        ' scrivo il periodo, se supero il valore trimestrale dell'anno corrente ci aggiungo 
                        ' la scrtta antergato
                        If competenza.anno_finale <> competenza.anno_iniziale Or _
                        competenza.quarto_finale <> competenza.quarto_iniziale Then
                            l_testo = "PERIODO "
                            ' The antergato mark appears when the competence ends before the shown
                            ' quarter. And binds tighter than Or, so the quarter is compared only
                            ' within the same year. Example for quarter 3-2010: an end of 1-2010
                            ' or 4-2009 is marked; 3-2010 is not.
                            If competenza.anno_finale < l_trimestre.anno Or _
                            competenza.quarto_finale < l_trimestre.quarto And competenza.anno_finale = l_trimestre.anno Then
                                l_testo = l_testo & "(antergato) "
                            End If
                            l_testo = l_testo & "da " & competenza.quarto_iniziale.ToString & "-" & _
                                competenza.anno_iniziale.ToString & " a " & _
                                competenza.quarto_finale.ToString & "-" & competenza.anno_finale.ToString
                        Else
                            l_testo = "TRIMESTRE "
                            If competenza.anno_finale < l_trimestre.anno Or _
                            competenza.quarto_finale < l_trimestre.quarto And competenza.anno_finale = l_trimestre.anno Then
                                l_testo = l_testo & "(antergato) "
                            End If
                            l_testo = l_testo & competenza.quarto_finale.ToString & "-" & competenza.anno_finale.ToString
                        End If
                        ' Example label: a competence from 1-2009 to 2-2009, shown for quarter
                        ' 3-2010, reads "PERIODO (antergato) da 1-2009 a 2-2009".
                        Me.Scrivi_cella(l_testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                        Me.scrivi_competenza(competenza, l_tipo, False, Nothing)
                        Me.Aggiungi_riga()
                    End If
                Next
                ' inserisco il riepilogo
                Call Me.Scrivi_cella("RIEPILOGO", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            ElseIf conta_competenze_int = 1 Then
                ' inserisco il periodo
                If l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).anno_finale <> l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).anno_iniziale Or _
                 l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).quarto_finale <> l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).quarto_iniziale Then
                    ' With a single match only its period label is written, with no antergato
                    ' mark. The global competence written below then fills the rest of that same
                    ' row.
                    l_testo = "PERIODO da "
                    l_testo = l_testo & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).quarto_iniziale.ToString & "-" & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).anno_iniziale.ToString & " a " & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).quarto_finale.ToString & "-" & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).anno_finale.ToString
                Else
                    l_testo = "TRIMESTRE "
                    l_testo = l_testo & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).quarto_finale.ToString & "-" & _
                        l_trimestre.lista_competenze_ricalcolo.Item(contatore_pos).anno_finale.ToString
                End If
                Me.Scrivi_cella(l_testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Else
                ' inserisco il periodo
                ' In questo caso scrivo il trimestre attuale
                l_testo = "TRIMESTRE "
                ' With no match, the label names the quarter itself, and the global competence
                ' follows on the same row.
                l_testo = l_testo & l_trimestre.quarto.ToString & "-" & l_trimestre.anno.ToString
                Me.Scrivi_cella(l_testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            End If

            ' ora aggiungo le righe: inizio competenze
            ' Nel ricalcolo debitori e CMS hanno competenze globali distinte.
            If l_tipo = tipo_competenza.tasso_debito Then
                ' Debit interest and CMS each have their own global recalculated competence.
                ' Credit interest also receives the quarter's credit-interest details, passed as
                ' Object.
                Call Me.scrivi_competenza(l_trimestre.competenza_globale_Deb_ricalcolo, l_tipo, True, Nothing)
            ElseIf l_tipo = tipo_competenza.CMS Then
                Call Me.scrivi_competenza(l_trimestre.competenza_globale_CMS_ricalcolo, l_tipo, True, Nothing)
            Else
                Call Me.scrivi_competenza(l_trimestre.competenza_globale_Cred_ricalcolo, l_tipo, _
                    True, CObj(Me.m_dettagli_creditori(l_trimestre.anno - ANNO_OFFSET, l_trimestre.quarto - 1)))
            End If
        Else
            ' Summary mode: the title cell is followed by scrivi_riassunto_competenza, which lays
            ' out all kinds for the quarter.
            l_testo = "TRIMESTRE "
            l_testo = l_testo & l_trimestre.quarto.ToString & "-" & l_trimestre.anno.ToString
            Call Me.Scrivi_cella(l_testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            ' inserisco il riassunto
            Call Me.scrivi_riassunto_competenza(l_trimestre)
        End If

    End Sub

    Public Sub Aggiorna_Griglia_Confronto_Creditori(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal l_dettagli_banca(,) As dati_creditori, _
                                                    ByVal l_credito_imposta_banca As Integer, ByVal ANNO As Integer, ByVal QUARTO As Byte, _
                                                    ByVal ANNO_END As Integer, ByVal QUARTO_END As Byte)
        ' Compares bank and recalculated credit interest quarter by quarter, from ANNO/QUARTO to
        ' ANNO_END/QUARTO_END inclusive, with a total row and a tax-credit row. Nothing is drawn
        ' without a grid or before a successful ricalcolo. Bank details may be Nothing, in which
        ' case the bank side shows empty quarters.
        If IsNothing(l_DataGrid) OrElse Not m_calcolato Then Exit Sub

        m_DataGrid = l_DataGrid
        Pulisci_Griglia(l_DataGrid)
        With l_DataGrid
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = True
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .AutoGenerateColumns = False
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With
        ' colonne 0-5 banca, 7-12 ricalcolo (periodo, capitalizzazione, lordi, aliquota, ritenuta, netti), 6 e 13 separatori, 14-15 scostamento
        For indice_colonna As Integer = 0 To 15
            ' 16 columns: 0-5 bank, 7-12 recalculation, 6 and 13 fixed 20-pixel separators, 14-15
            ' deviation. Scrivi_cella writes at m_col_index, so the code jumps between sides by
            ' setting the cursor.
            Dim colonna As New DataGridViewTextBoxColumn
            colonna.SortMode = DataGridViewColumnSortMode.NotSortable
            If indice_colonna = 6 Or indice_colonna = 13 Then
                colonna.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                colonna.Width = 20
            End If
            m_DataGrid.Columns.Add(colonna)
        Next

        ' First row: the two side titles, at column 0 and column 7.
        Aggiungi_riga()
        Scrivi_cella("INTERESSI CREDITORI (da Banca)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        m_col_index = 7
        Scrivi_cella("INTERESSI CREDITORI (da Ricalcolo)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        Aggiungi_riga()
        ' The same six headings are written for each side, starting at column lato * 7: 0 for the
        ' bank, 7 for the recalculation.
        For lato As Integer = 0 To 1
            m_col_index = lato * 7
            For Each intestazione As String In New String() {"PERIODO", "CAPITAL.", "LORDI", "ALIQUOTA", "RITENUTA", "NETTI"}
                Scrivi_cella(intestazione, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Next
        Next
        m_col_index = 14
        Scrivi_cella("SCOSTAM.", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("SCOSTAM. (%)", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

        ' totali(lato, 0..2) hold gross, withholding and net per side. They feed the TOTALE row
        ' and its deviation.
        Dim totali(1, 2) As Long   ' (lato, lordi/ritenuta/netti)
        Dim trovato As Boolean = False
        Dim l_anno As Integer = ANNO
        Dim l_quarto As Byte = QUARTO
        ' The year cap bounds the loop even when the end period is never reached.
        Do While comparatore.ComparaPeriodi(l_anno, l_quarto, ANNO_END, QUARTO_END) <= 0 AndAlso l_anno <= 2100
            ' Each side starts from an empty dati_creditori, so a missing bank array leaves the
            ' bank side at zero and without a date.
            Dim dettagli() As dati_creditori = {New dati_creditori, New dati_creditori}
            If Not IsNothing(l_dettagli_banca) Then dettagli(0) = l_dettagli_banca(l_anno - ANNO_OFFSET, l_quarto - 1)
            dettagli(1) = m_dettagli_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)
            ' A quarter gets a row only if either side has non-zero gross interest, non-zero
            ' withholding or a capitalisation date. Empty quarters are skipped without a blank
            ' row.
            If dettagli(0).interessi_lordi <> 0 OrElse dettagli(0).ritenuta_fiscale <> 0 OrElse dettagli(0).data_capital <> Nothing OrElse _
               dettagli(1).interessi_lordi <> 0 OrElse dettagli(1).ritenuta_fiscale <> 0 OrElse dettagli(1).data_capital <> Nothing Then
                trovato = True
                Aggiungi_riga()
                Dim netti(1) As Long
                For lato As Integer = 0 To 1
                    m_col_index = lato * 7
                    With dettagli(lato)
                        ' When l_tipo_valuta is lire, gross and withholding go through the
                        ' euro-to-lire helper before net and totals are computed.
                        If l_tipo_valuta = VALUTA_LIRE Then
                            riga_valori_competenza.Converti_Euro2Lira(.interessi_lordi)
                            riga_valori_competenza.Converti_Euro2Lira(.ritenuta_fiscale)
                        End If
                        ' Example: gross 100 and withholding 26 give net 74 for that side.
                        netti(lato) = .interessi_lordi - .ritenuta_fiscale
                        ' Without a capitalisation date, the period and date cells stay blank; the
                        ' amounts are still written.
                        If .data_capital = Nothing Then
                            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                        Else
                            Scrivi_cella(.quarto_iniziale.ToString & "-" & .anno_iniziale.ToString & " / " & .quarto_finale.ToString & "-" & .anno_finale.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                            Scrivi_cella(.data_capital, tipo_formato.data, DataGridViewContentAlignment.MiddleCenter)
                        End If
                        Scrivi_cella(.interessi_lordi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                        ' With no rate date the rate is written in tasso format. Otherwise it
                        ' becomes text, e.g. rate 0.26 shows as 26 with three decimals followed by
                        ' "% al " and the short date.
                        If .data_aliquota = Nothing Then
                            Scrivi_cella(.aliquota_fiscale, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
                        Else
                            Scrivi_cella(FormatNumber(.aliquota_fiscale * 100, 3) & "% al " & .data_aliquota.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        End If
                        Scrivi_cella(.ritenuta_fiscale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(netti(lato), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                        totali(lato, 0) += .interessi_lordi
                        totali(lato, 1) += .ritenuta_fiscale
                        totali(lato, 2) += netti(lato)
                    End With
                Next
                ' Deviation for the row is recalculated net minus bank net, measured against bank
                ' net. Example: 80 against 74 gives 6.
                Scrivi_scostamento_creditori(netti(1) - netti(0), netti(0))
            End If
            ' Quarter 4 wraps to quarter 1 of the next year.
            l_quarto = CByte(l_quarto + 1)
            If l_quarto > 4 Then
                l_quarto = 1
                l_anno += 1
            End If
        Loop

        Aggiungi_riga()
        ' When no quarter qualified, the row after the last data row carries the notice and the
        ' totals are not written.
        If Not trovato Then
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Exit Sub
        End If
        'totali
        Aggiungi_riga()
        ' The TOTALE row repeats the side layout, leaving the period-date and rate columns blank.
        For lato As Integer = 0 To 1
            m_col_index = lato * 7
            Scrivi_cella("TOTALE", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(totali(lato, 0), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(totali(lato, 1), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(totali(lato, 2), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Next
        ' The total deviation compares the net totals of the two sides.
        Scrivi_scostamento_creditori(totali(1, 2) - totali(0, 2), totali(0, 2))
        'crediti d'imposta (storni in dare per minori interessi creditori)
        Aggiungi_riga()
        Scrivi_cella("CREDITI D'IMPOSTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' The bank's tax-credit count goes under the bank's NETTI column (5), the recalculated one
        ' under column 12, and their difference under column 14, all as text.
        m_col_index = 5
        Scrivi_cella(l_credito_imposta_banca.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        m_col_index = 7
        Scrivi_cella("CREDITI D'IMPOSTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        m_col_index = 12
        Scrivi_cella(m_credito_imposta.ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        m_col_index = 14
        Scrivi_cella((m_credito_imposta - l_credito_imposta_banca).ToString, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
    End Sub

    ''' <summary>
    ''' Scostamento ricalcolo - banca nelle colonne 14-15, con la percentuale come nelle altre griglie di confronto.
    ''' </summary>
    Private Sub Scrivi_scostamento_creditori(ByVal differenziale As Double, ByVal riferimento As Double)
        ' Column 14 gets the signed difference. Column 15 gets its absolute value divided by the
        ' absolute reference, with EPSILON_DIVISION_ZERO added to the denominator.
        m_col_index = 14
        Scrivi_cella(differenziale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        differenziale = System.Math.Abs(differenziale) / (System.Math.Abs(riferimento) + EPSILON_DIVISION_ZERO)
        ' A ratio of 0 is written as "0", a ratio up to 1 in tasso format, anything above 1 as
        ' ">100". Example: difference 6 against reference 74 gives about 0.081; difference 150
        ' against 100 gives ">100".
        If differenziale = 0 Then
            Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ElseIf differenziale <= 1 Then
            Scrivi_cella(differenziale, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If
    End Sub
End Class
