' Builds, for one quarter, a grid that sets the charges printed by the bank beside the charges
' computed from the capitalisation lists, row by row. scrivi_riassunto_competenza reads the
' quarter's paper entries and the class arrays m_capitalizzazioni_debitori, _creditori, _CMS,
' _spese and _valuta at the slot for that year and quarter. It brings the computed totals into the
' quarter's currency and fills m_DataGrid through Scrivi_cella and Aggiungi_riga. Each data row
' holds the paper label, debit and credit, then the computed label, debit and credit, their
' difference, and that difference as a share of the paper amount. When the quarter has nothing to
' show, the grid is rebuilt with five columns and holds only a notice; otherwise
' scrivi_intestazione_riassunto runs first and the rows follow.
Partial Public Class calcolatore_banca
    Implements IDisposable


#Region " DATI DA REGISTRO "

    '''''''''''''''''''''''''''''''''''''''''''''''''
    ''' Gestione competenze trimestrali scalari '''
    '''''''''''''''''''''''''''''''''''''''''''''''''

    ' dati per capitalizzazione trimestrale

#End Region


#Region " DATI TEMPORANEI DURANTE ESTRAZIONE COMPETENZE "

    ' indici di scrittura nella griglia

#End Region


#Region " DATI DA VISUALIZZARE "


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' Dati relativi al riassunto delle competenze sul piano unico '''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ' dichiarazione griglia visualizzazione dati a schermo


#End Region


    ''' <summary>
    ''' Position j of lista_competenze_cartacee must match position j of the values returned by
    ''' Enum.GetValues for tipo_competenza, so the list needs at least that many entries. Entries
    ''' after those positions are free items: bank adjustments or other charges.
    ''' </summary>
    Private Sub scrivi_riassunto_competenza(ByVal trimestre As dati_trimestre)
        ' per la scrittura unica delle competenze
        Dim competenza_debitore As Double = 0
        ' Paper totals (competenza_*) and computed totals (competenza_rettificata_*) each receive
        ' an amount on the side its sign selects, so a row adds to one side only.
        Dim competenza_creditore As Double = 0
        Dim competenza_rettificata_debitore As Double = 0
        Dim competenza_rettificata_creditore As Double = 0
        Dim competenza_spese As Double
        ' stot_rett sums the avere, and stot_spe the dare, of the bank adjustment entries; both
        ' are written unchanged on the paper and computed sides.
        Dim stot_rett As Double = 0
        Dim stot_spe As Double = 0

        ' variabili di uso generico
        Dim j As Integer

        ' variabili per la scrittura
        Dim aliquote As Array = System.Enum.GetValues(GetType(tipo_competenza))
        ' Bold style derived from the grid font, used only for the final balance row.
        Dim obj_competenza As New DataGridViewCellStyle
        obj_competenza.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        ' inizializza variabili locali
        competenza_spese = 0

        ' determina totali competenze
        Dim num_aliquote As Integer = aliquote.GetUpperBound(0) + 1
        ' Scans only the entries past the enum positions; if the list holds no more than
        ' num_aliquote entries, nothing is added.
        For j = num_aliquote To trimestre.lista_competenze_cartacee.Count - 1
            ' Adjustment entries are kept apart, and all other extra entries net into
            ' competenza_spese as avere minus dare; e.g. avere 50 plus dare 20 gives 30.
            If trimestre.lista_competenze_cartacee(j).descrizione = tipo_operazione.rettifica_interessi_banca Or trimestre.lista_competenze_cartacee(j).descrizione = tipo_operazione.rettifica_CMS_banca Then
                stot_rett += trimestre.lista_competenze_cartacee(j).avere
                stot_spe += trimestre.lista_competenze_cartacee(j).dare
            Else
                competenza_spese += trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
            End If
        Next

        ' determina se scrivere o meno
        Dim scrivo As Boolean = Not IsNothing(m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or Not IsNothing(m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or Not IsNothing(m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or Not IsNothing(m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1))
        If Not scrivo Then
            ' Only when no list exists are the per-type paper entries checked for a non-zero dare
            ' or avere.
            For j = aliquote.GetLowerBound(0) To aliquote.GetUpperBound(0)
                scrivo = scrivo Or Not (trimestre.lista_competenze_cartacee(j).dare = 0 And trimestre.lista_competenze_cartacee(j).avere = 0)
            Next
        End If
        ' A non-zero net of other charges also forces the summary, while a quarter holding only
        ' adjustment entries still gets the notice.
        scrivo = scrivo Or Not (competenza_spese = 0)

        ' gestisce scrittura
        If Not scrivo Then

            ' diversamente se non c'è nulla da scrivere scrive solo la temestre e poi termina
            ' cancella tutte le colonne della griglia
            For icol = m_DataGrid.Columns.Count - 1 To 0 Step -1
                ' Columns are removed from last to first, so the remaining indices stay valid
                ' during the loop.
                m_DataGrid.Columns(icol).Dispose()
                m_DataGrid.Columns.RemoveAt(icol)
            Next icol

            ' aggiunge le colonne alla griglia di visualizzazione dei dati
            For icol = 1 To 5
                Dim p As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
                p.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                p.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(p)
                p = Nothing
            Next

            ' inizializza indici
            m_row_index = -1
            m_col_index = 0

            Dim testo As String
            testo = "TRIMESTRE "
            testo &= trimestre.quarto.ToString & "-" & trimestre.anno.ToString
            Scrivi_cella(testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            ' The second row places the notice after two blank cells.
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' Returns before the header, capitalisations and totals, so none of them are written
            ' for an empty quarter.
            Return

        End If

        ' scrive intestazione
        scrivi_intestazione_riassunto()

        ' esegue capitalizzazioni
        Dim credito_fin_netto As Double = 0
        ' Credit total is avere minus dare, so a positive value is a net credit to the account
        ' holder.
        If Not IsNothing(m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            Dim movimento As riga_movimenti
            For Each movimento In m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                credito_fin_netto = credito_fin_netto + movimento.avere - movimento.dare
            Next movimento
        End If
        Dim debito_fin_netto As Double = 0
        ' Debit total takes the opposite sign: movements with dare 120 and avere 20 give 100.
        If Not IsNothing(m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            Dim movimento As riga_movimenti
            For Each movimento In m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                debito_fin_netto = debito_fin_netto - movimento.avere + movimento.dare
            Next movimento
        End If
        Dim cms_totale As Double = 0
        ' Maximum-overdraft commission is summed with the same sign as debit interest.
        If Not IsNothing(m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            Dim movimento As riga_movimenti
            For Each movimento In m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                cms_totale = cms_totale - movimento.avere + movimento.dare
            Next movimento
        End If
        Dim altre_spese As Double = 0
        ' Other charges use the credit sign, avere minus dare.
        If Not IsNothing(m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            Dim movimento As riga_movimenti
            For Each movimento In m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                altre_spese = altre_spese + movimento.avere - movimento.dare
            Next movimento
        End If

        ' converte se necessario valuta capitalizzazioni
        If m_capitalizzazioni_valuta(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = VALUTA_EURO And trimestre.tipo_valuta = VALUTA_LIRE Then
            riga_valori_competenza.Converti_Euro2Lira(credito_fin_netto)
            riga_valori_competenza.Converti_Euro2Lira(debito_fin_netto)
            riga_valori_competenza.Converti_Euro2Lira(cms_totale)
            riga_valori_competenza.Converti_Euro2Lira(altre_spese)
        ElseIf m_capitalizzazioni_valuta(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = VALUTA_LIRE And trimestre.tipo_valuta = VALUTA_EURO Then
            riga_valori_competenza.Converti_Lira2Euro(credito_fin_netto)
            riga_valori_competenza.Converti_Lira2Euro(debito_fin_netto)
            riga_valori_competenza.Converti_Lira2Euro(cms_totale)
            riga_valori_competenza.Converti_Lira2Euro(altre_spese)
        End If

        ' applica rettifiche sulle spese e sulle entrate competenze
        altre_spese = altre_spese - stot_rett + stot_spe

        ' scrive competenze periodi
        Dim competenza_cartacea As Double
        ' For each competence type, one row of eight cells: six cells written by the branch, then
        ' the difference and ratio after it.
        For j = aliquote.GetLowerBound(0) To aliquote.GetUpperBound(0)

            ' aggiunge nuova riga
            Aggiungi_riga()

            ' scrive la singola aliquota
            If CType(aliquote.GetValue(j), tipo_competenza) = tipo_competenza.tasso_credito Then

                ' scrive intera riga di creditore
                Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' Paper credit layout: if dare is set, it is shown, with avere shown only when
                ' non-zero; otherwise the dare cell is blank and avere is shown even if zero.
                If trimestre.lista_competenze_cartacee(j).dare <> 0 Then
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    If trimestre.lista_competenze_cartacee(j).avere <> 0 Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(j).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo)
                    End If
                Else
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                End If
                ' Only the net reaches the totals: dare 30 and avere 10 add 20 to
                ' competenza_debitore.
                If trimestre.lista_competenze_cartacee(j).dare > trimestre.lista_competenze_cartacee(j).avere Then
                    competenza_debitore -= trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                Else
                    competenza_creditore += trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                End If

                ' scrive compettenza periodo (calcolata)
                Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' A negative computed credit is shown as a positive debit and counted on the debit
                ' side.
                If credito_fin_netto < 0 Then
                    Scrivi_cella(-credito_fin_netto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo)
                    competenza_rettificata_debitore -= credito_fin_netto
                Else
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(credito_fin_netto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    competenza_rettificata_creditore += credito_fin_netto
                End If

                ' determina differenza tra le due competenze
                competenza_cartacea = credito_fin_netto - (trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare)

            ElseIf CType(aliquote.GetValue(j), tipo_competenza) = tipo_competenza.tasso_debito Then

                ' scrive intera riga di debitore
                Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' Paper debit layout: when avere is set, dare is shown or left blank and then
                ' avere is shown; otherwise dare is shown and the avere cell is blank.
                If trimestre.lista_competenze_cartacee(j).avere <> 0 Then
                    If trimestre.lista_competenze_cartacee(j).dare <> 0 Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(j).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo)
                    End If
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo)
                End If
                If trimestre.lista_competenze_cartacee(j).dare > trimestre.lista_competenze_cartacee(j).avere Then
                    competenza_debitore -= trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                Else
                    competenza_creditore += trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                End If

                ' scrive compettenza periodo (calcolata)
                Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' A negative computed debit means a net credit, so it goes in the avere cell and
                ' on the credit side.
                If debito_fin_netto < 0 Then
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(-debito_fin_netto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    competenza_rettificata_creditore -= debito_fin_netto
                Else
                    Scrivi_cella(debito_fin_netto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo)
                    competenza_rettificata_debitore += debito_fin_netto
                End If

                ' calcola differenza tra le due competenze
                competenza_cartacea = -debito_fin_netto - (trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare)

            ElseIf CType(aliquote.GetValue(j), tipo_competenza) = tipo_competenza.CMS Then

                ' scrive intera riga di commissione massimo scoperto
                Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' Same layout as the debit interest row.
                If trimestre.lista_competenze_cartacee(j).avere <> 0 Then
                    If trimestre.lista_competenze_cartacee(j).dare <> 0 Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(j).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo)
                    End If
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(trimestre.lista_competenze_cartacee(j).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo)
                End If
                If trimestre.lista_competenze_cartacee(j).dare > trimestre.lista_competenze_cartacee(j).avere Then
                    competenza_debitore -= trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                Else
                    competenza_creditore += trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare
                End If

                ' scrive compettenza periodo (calcolata)
                Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' Computed commission is placed exactly like the computed debit interest.
                If cms_totale < 0 Then
                    Scrivi_cella("", tipo_formato.testo)
                    Scrivi_cella(-cms_totale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    competenza_rettificata_creditore -= cms_totale
                Else
                    Scrivi_cella(cms_totale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo)
                    competenza_rettificata_debitore += cms_totale
                End If

                ' calcola differenza tra le due competenze
                competenza_cartacea = -cms_totale - (trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare)

            Else

                ' Every tipo_competenza value without a branch here stops the summary, so a new
                ' enum member needs its own branch.
                Throw New NotSupportedException("calcolatore_banca.scrivi_riassunto_competenza(): Unknown competenza type.")

            End If

            ' scrive differenze (calcolata) con applicazione valore assoluto per evitare differenze infinitesime negative
            Scrivi_cella(competenza_cartacea, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' Ratio is the difference over the paper net, with EPSILON_DIVISION_ZERO keeping the
            ' denominator above zero; 20 over 100 gives 0.2, and a non-zero difference on a zero
            ' paper net becomes huge.
            competenza_cartacea = Math.Abs(competenza_cartacea) / (Math.Abs(trimestre.lista_competenze_cartacee(j).avere - trimestre.lista_competenze_cartacee(j).dare) + EPSILON_DIVISION_ZERO)
            ' "0" appears only for an exact zero difference; ratios above 1 show ">100" instead of
            ' a number.
            If competenza_cartacea = 0 Then
                Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf competenza_cartacea <= 1 Then
                Scrivi_cella(competenza_cartacea, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If

        Next j

        ' aggiunge nuova riga
        Aggiungi_riga()

        ' scrive spese
        Scrivi_cella("Altre spese/storni banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' A zero or negative net goes to the dare cell as a positive amount, so zero shows as 0 in
        ' dare.
        If competenza_spese > 0 Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(competenza_spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            competenza_creditore += competenza_spese
        Else
            Scrivi_cella(-competenza_spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo)
            competenza_debitore -= competenza_spese
        End If
        Scrivi_cella("Altre spese/storni banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Computed other charges, already net of adjustments, are placed with the same sign rule.
        If altre_spese > 0 Then
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(altre_spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            competenza_rettificata_creditore += altre_spese
        Else
            Scrivi_cella(-altre_spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo)
            competenza_rettificata_debitore -= altre_spese
        End If
        ' Difference of computed minus paper other charges, with the ratio taken against the paper
        ' amount.
        competenza_cartacea = altre_spese - competenza_spese
        Scrivi_cella(competenza_cartacea, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        competenza_cartacea = Math.Abs(competenza_cartacea) / (Math.Abs(competenza_spese) + EPSILON_DIVISION_ZERO)
        If competenza_cartacea = 0 Then
            Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ElseIf competenza_cartacea <= 1 Then
            Scrivi_cella(competenza_cartacea, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        ' aggiunge nuova riga
        Aggiungi_riga()

        ' scrive rettifiche
        Scrivi_cella("Rettifica competenze banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' The same adjustment amounts go on both sides, so the difference and ratio cells are
        ' written as fixed zeros.
        Scrivi_cella(stot_spe, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(stot_rett, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        competenza_creditore += stot_rett
        competenza_debitore += stot_spe
        Scrivi_cella("Rettifica competenze banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        Scrivi_cella(stot_spe, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(stot_rett, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        competenza_rettificata_creditore += stot_rett
        competenza_rettificata_debitore += stot_spe
        Scrivi_cella(0, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        competenza_cartacea = Math.Abs(competenza_cartacea) / (Math.Abs(competenza_spese) + EPSILON_DIVISION_ZERO)
        Scrivi_cella(0, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)

        ' aggiunge nuova riga
        Aggiungi_riga()

        ' scrive risultati finali
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Totals cover the type rows, other charges and adjustments, for each side.
        Scrivi_cella(competenza_debitore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(competenza_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        Scrivi_cella(competenza_rettificata_debitore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(competenza_rettificata_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        ' aggiunge e scrive sbilancio competenze
        Aggiungi_riga()
        ' The first row is a spacer; the row at m_row_index after the second call gets the bold
        ' style.
        Aggiungi_riga()
        m_DataGrid.Rows(m_row_index).DefaultCellStyle = obj_competenza
        ' On a tie, the row reads "Sbilancio" with 0 in the debit cell; otherwise the larger side
        ' sets the label and the cell.
        If competenza_debitore >= competenza_creditore Then
            Scrivi_cella("Sbilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella(competenza_debitore - competenza_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo)
        Else
            Scrivi_cella("Bilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(-competenza_debitore + competenza_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        End If
        If competenza_rettificata_debitore >= competenza_rettificata_creditore Then
            Scrivi_cella("Sbilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella(competenza_rettificata_debitore - competenza_rettificata_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo)
        Else
            Scrivi_cella("Bilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo)
            Scrivi_cella(-competenza_rettificata_debitore + competenza_rettificata_creditore, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        End If
        ' Final difference is the computed net (credit minus debit) minus the paper net; e.g.
        ' computed 50 against paper 40 gives 10.
        competenza_cartacea = competenza_rettificata_creditore - competenza_rettificata_debitore - (competenza_creditore - competenza_debitore)
        Scrivi_cella(competenza_cartacea, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        ' Ratio is taken against the paper net balance, with the same 0, rate or ">100" display as
        ' the other rows.
        competenza_cartacea = Math.Abs(competenza_cartacea) / (Math.Abs(competenza_creditore - competenza_debitore) + EPSILON_DIVISION_ZERO)
        If competenza_cartacea = 0 Then
            Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ElseIf competenza_cartacea <= 1 Then
            Scrivi_cella(competenza_cartacea, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

    End Sub


End Class
