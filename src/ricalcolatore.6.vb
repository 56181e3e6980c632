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
        ' Fills the grid for one quarter with three sections: interest, CMS and spese/storni. Each
        ' section has detail rows, totals and, in vertical mode, combined rows. In all six
        ' four-element arrays, slot 0 is bank intra fido, 1 is bank extra fido, 2 is recalculated
        ' intra fido and 3 is recalculated extra fido, matching intestazioni_colonne(0 to 3).
        Dim valore_iniziale(3) As Long
        Dim valore_iniziale_cms(3) As Long
        Dim valore_iniziale_storni(3) As Long
        Dim competenze_disponibili(3) As riga_movimenti
        Dim competenze_disponibili_cms(3) As riga_movimenti
        Dim competenze_disponibili_storni(3) As riga_movimenti
        Dim nome As String
        Dim numero_colonne As Integer
        Dim intestazioni_colonne(5) As String
        Dim Stile_riga_totale As DataGridViewCellStyle
        Dim extra_fido As Long
        Dim intra_fido As Long


        'Ritorna se la griglia non è correttamente passata
        If IsNothing(l_DataGrid) Then Exit Sub

        'Assegna le competenze disponibili
        If Not IsNothing(m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(0) = m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(0) = Nothing
        ' Every store here and below is indexed by year minus 1900 and quarter minus one. For
        ' example, year 2004, quarter 2 reads slot (104, 1). An l_quarto of 0 gives index -1 and
        ' throws.
        If Not IsNothing(m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(1) = m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(2) = m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)) Then competenze_disponibili(3) = m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.debitori).Clone Else competenze_disponibili(3) = Nothing

        'Assegna le competenze CMS
        If Not IsNothing(m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(0) = m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(0) = Nothing
        If Not IsNothing(m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(1) = m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(2) = m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)) Then competenze_disponibili_cms(3) = m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.CMS).Clone Else competenze_disponibili_cms(3) = Nothing

        'Assegna le spese/storni bancarie
        If Not IsNothing(m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(0) = m_competenze_banca(l_anno - 1900, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(0) = Nothing
        If Not IsNothing(m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(1) = m_competenze_banca_extra(l_anno - 1900, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(1) = Nothing
        If Not IsNothing(m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(2) = m_competenze(l_anno - 1900, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(2) = Nothing
        If Not IsNothing(m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.spese)) Then competenze_disponibili_storni(3) = m_competenze_extra(l_anno - 1900, l_quarto - 1, indice_competenza.spese).Clone Else competenze_disponibili_storni(3) = Nothing

        'Assegna l'ammontare dei valori iniziali nella contabilità
        valore_iniziale(0) = m_competenze_banca_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)
        ' Initial values are read whether or not the matching entry exists. The vertical blocks
        ' use the recalculated initial values even when the recalculated entry is Nothing.
        valore_iniziale(1) = m_competenze_banca_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)
        valore_iniziale(2) = m_competenze_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)
        valore_iniziale(3) = m_competenze_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.debitori)

        'Assegna l'ammontare dei valori iniziali nella contabilità
        valore_iniziale_cms(0) = m_competenze_banca_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(1) = m_competenze_banca_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(2) = m_competenze_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_cms(3) = m_competenze_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.CMS)
        valore_iniziale_storni(0) = m_competenze_banca_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(1) = m_competenze_banca_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(2) = m_competenze_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.spese)
        valore_iniziale_storni(3) = m_competenze_extra_iniziale(l_anno - 1900, l_quarto - 1, indice_competenza.spese)

        'Converte l'ammontare dei valori iniziali nella contabilità nella valuta richiesta
        If l_tipo_valuta = tipo_valuta.lira Then
            ' Initial values are plain Long amounts and are always converted, even when the method
            ' exits early below. The entries are converted separately, and only when present.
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
        ' m_DataGrid must already be assigned here, because the bold font is derived from its
        ' font.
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
            ' The headings are an ordinary row, so a clipboard copy still carries them, while the
            ' empty column headers are left out.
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
            ' Without the intra/extra split only one column is built to hold the message, and the
            ' method returns before any amount is written.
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
        ' The eight columns must match the eight cells written in every full row: label, operation
        ' date, value date, DARE, AVERE, two text fields and initial value.
        numero_colonne = 8
        For i = 1 To numero_colonne
            'Crea una nuova colonna
            nuova_colonna = New DataGridViewTextBoxColumn
            nuova_colonna.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            nuova_colonna.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Under Fill sizing the grid recomputes widths, so the minimum widths are the limits
            ' that last. Column 1 has no minimum.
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
        ' For example, l_quarto 2 and l_anno 2004 give the title "TRIMESTRE 2-2004".
        nome = nome & l_quarto.ToString & "-" & l_anno.ToString
        Scrivi_cella(nome, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        'Converte le competenze nel valuta di riferimento
        If m_tipo_valuta = tipo_valuta.lira Then
            ' This conversion runs after the early exit and skips missing entries, which later
            ' show as "Nessun dato".
            For n = 0 To 3
                If Not IsNothing(competenze_disponibili(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili(n))
                If Not IsNothing(competenze_disponibili_cms(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili_cms(n))
                If Not IsNothing(competenze_disponibili_storni(n)) Then riga_movimenti.Converti_Euro2Lira(competenze_disponibili_storni(n))
            Next
        End If

        '*******************************************************************
        'Inserisce le intestazioni delle colonne dello schema
        Aggiungi_riga()
        ' Doubled height, together with wrapping, leaves room for two-line headings such as VALORE
        ' INIZIALE.
        m_DataGrid.Rows(m_row_index).Height *= 2
        ' The heading row leaves the label column blank and names the other seven columns in the
        ' order every data row writes them.
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("DATA OPERAZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DATA VALUTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DARE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("AVERE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("DESCRIZIONE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("NOTA", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        Scrivi_cella("VALORE INIZIALE", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
        ' Headings 4 and 5 are used only by the vertical blocks, through index n + 4.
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
                ' A missing entry puts "Nessun dato" in the value-date column and zero in DARE and
                ' AVERE. The last three cells are left unwritten and nothing is added to the
                ' totals.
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
                ' extra_fido accumulates avere minus dare, and intra_fido accumulates the initial
                ' value, for every row since the last total, whichever credit-line side the row
                ' belongs to. Rows whose entry is Nothing add nothing.
                extra_fido = extra_fido + competenze_disponibili(n).avere - competenze_disponibili(n).dare
                intra_fido += valore_iniziale(n)
            End If
            ' Entries stay in the array past this loop only outside horizontal mode. The vertical
            ' block below reads them, and that block never runs in horizontal mode.
            If m_parametri.scansione_competenze = tipo_scansione_competenze.orizzontale Then competenze_disponibili(n) = Nothing
            ' Slots 1 and 3 each close a pair, so one subtotal follows the two bank rows and
            ' another follows the two recalculated rows.
            If n = 1 Or n = 3 Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                ' The bold style is set on the whole row, so it also covers the two blank cells
                ' already written.
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = Stile_riga_totale
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' A net amount of zero or more goes into AVERE. A negative net amount goes into
                ' DARE as its absolute value. Either way, one of the two cells is always 0.
                ' Example: avere 150 and dare 400 give -250, shown as DARE 250 and AVERE 0.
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
                ' Resetting after each pair lets the next pair, and the next section, start from
                ' zero. No section clears these totals when it begins.
                extra_fido = 0
                intra_fido = 0
            End If
        Next

        '*******************************************************************
        'Crea le colonne d'analisi per la scansione SCA 
        If m_parametri.scansione_competenze = tipo_scansione_competenze.verticale Then
            ' In vertical mode each credit-line side gets one combined row. n = 0 merges bank slot
            ' 0 with recalculated slot 2, and n = 1 merges slot 1 with slot 3. This depends on the
            ' loop above having kept the entries, which it does only outside horizontal mode.
            Dim importo As Long
            Dim imp_iniziale As Long

            'Scorre le poste trimestrali
            For n = 0 To 1

                'Scrive le competenze con lo stesso intervallo di valuta
                Aggiungi_riga()
                Scrivi_cella(intestazioni_colonne(n + 4), tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

                ' A combined row reads "Nessun dato" only when both the bank entry and the
                ' recalculated entry for the same credit-line side are missing. If only the bank
                ' entry is missing, importo equals the recalculated initial value and imp_iniziale
                ' equals its negation.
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
                        importo = competenze_disponibili(n).avere - competenze_disponibili(n).dare
                        imp_iniziale = valore_iniziale(n)
                    End If
                    ' The combined figure takes the bank entry's avere minus dare and adds the
                    ' recalculated initial value; the dare and avere of the recalculated entry are
                    ' not read. Example: bank dare 500, bank avere 0, bank initial 500 and
                    ' recalculated initial 300 give importo -200 (shown as DARE 200) and
                    ' imp_iniziale 200.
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
                    Scrivi_cella("Comp. banca pagate solo su q.p. illegittima", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(imp_iniziale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                    ' Both combined rows feed a single total at the end. The horizontal loop, by
                    ' contrast, writes one subtotal per pair.
                    extra_fido += importo
                    intra_fido += imp_iniziale
                End If

                'Pulisce la descrizione della voce
                competenze_disponibili(n) = Nothing
                competenze_disponibili(n + 2) = Nothing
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
            ' Reset here so the CMS section starts from zero.
            extra_fido = 0
            intra_fido = 0
        End If

        '*******************************************************************
        'Ricalcola la commissione di massimo scoperto (CMS)
        Aggiungi_riga()
        Aggiungi_riga()
        Scrivi_cella("ANALISI CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Uses the same layout, sign rule and per-pair subtotals as the interest section, applied
        ' to the CMS arrays.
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
            ' As with interest, CMS entries are kept only for the vertical block.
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
            ' Same combination as the interest vertical block: bank net movement plus recalculated
            ' initial value, with one total for both sides.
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
            ' Reset here so the storni section starts from zero.
            extra_fido = 0
            intra_fido = 0
        End If

        '*******************************************************************
        'Ricalcola i pagamenti e storni bancari (spese/storni)
        Aggiungi_riga()
        Aggiungi_riga()
        Scrivi_cella("ANALISI SPESE/STORNI", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Same layout as the interest section, applied to the spese/storni arrays. Being the last
        ' section, its totals are reset only when it finishes.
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
            ' Same combination as the interest vertical block, applied to the spese/storni arrays.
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


    Public Function ricalcolo(ByVal controlla_licenza As Boolean) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Sub Aggiorna_Griglia_Competenze(ByVal l_DataGrid As DataGridView, ByVal l_trimestre As dati_trimestre, Optional ByVal l_tipo As tipo_competenza = -1)
        Throw New NotImplementedException()
    End Sub

    Public Sub Aggiorna_Griglia_Confronto_Creditori(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal l_dettagli_banca(,) As dati_creditori, _
                                                    ByVal l_credito_imposta_banca As Integer, ByVal ANNO As Integer, ByVal QUARTO As Byte, _
                                                    ByVal ANNO_END As Integer, ByVal QUARTO_END As Byte)
        Throw New NotImplementedException()
    End Sub
End Class
