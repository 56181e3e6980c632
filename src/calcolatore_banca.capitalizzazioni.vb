' Builds the quarterly capitalization movements of an account calculation and the master rate
' table used by later calculations, and writes values into a grid cell by cell. Each
' Aggiorna_capitalizzazioni_* method turns one amount for a range of quarters into a single
' riga_movimenti dated data_capital. It appends that row to the list for the capitalization
' quarter in an array indexed by anno - ANNO_OFFSET and quarto - 1; the debit, CMS and spese
' versions also record it in slot 0, 1 or 2 of lista_competenze for the final quarter.
' Genera_master_tassi copies condition rows into a new list, then either renumbers fido notes per
' date or calls Aggiungi_fidi, which uses Aggiorna_blocco_stessa_decorrenza to put each fido's
' limite into the date blocks it covers. The grid helpers share the m_row_index and m_col_index
' cursor: Pulisci_Griglia resets it, and Aggiungi_riga and Scrivi_cella advance it.
Partial Public Class calcolatore_banca
    Implements IDisposable

    ''' <summary>
    ''' Turns a signed debit interest total for the quarters from anno_iniziale/quarto_iniziale to
    ''' anno_finale/quarto_finale into one movement dated data_capital. A positive or zero amount is
    ''' booked in dare with rimessa mai; a negative one becomes a storno in avere with the caller's
    ''' RIMESSA_AVERE. Quarters 1 to 4 become array columns 0 to 3 and years are shifted by
    ''' ANNO_OFFSET, so every year and quarter passed must fall inside the arrays and lookup tables.
    ''' </summary>
    Public Shared Sub Aggiorna_capitalizzazioni_debitori(ByVal interessi_competenza As Double, _
                                                          ByVal lista_capitalizzazioni(,) As List(Of riga_movimenti), _
                                                          ByVal lista_competenze(,,) As riga_movimenti, _
                                                          ByVal RIMESSA_AVERE As tipo_rimessa, _
                                                          ByVal anno_iniziale As Integer, ByVal quarto_iniziale As Byte, _
                                                          ByVal anno_finale As Integer, ByVal quarto_finale As Byte, _
                                                          ByVal anno_capital As Integer, ByVal quarto_capital As Byte, _
                                                          ByVal data_capital As Date, _
                                                          Optional ByVal intra_extra_flag As Boolean = False, Optional ByVal intra_extra_string As String = "")

        Dim riga As riga_movimenti
        Dim INTESTAZIONE As String
        Dim DARE As Int64
        Dim AVERE As Int64
        DARE = 0 : AVERE = 0 : INTESTAZIONE = ""
        'Per evitare problemi di precisione nel calcolo
        Dim l_flag_ordine As Int64 = 0L

        Dim rimessa As tipo_rimessa
        Dim tipo_operazione As tipo_operazione
        ' Zero interest takes the booking branch, so a row with a zero amount is still appended.
        If interessi_competenza >= 0 Then
            ' CLng rounds the Double to the nearest whole unit with ties going to even, so 12.5
            ' becomes 12 and 13.5 becomes 14.
            DARE = CLng(interessi_competenza)
            AVERE = 0
            INTESTAZIONE = "Capital. debitori "
            tipo_operazione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito)
            rimessa = tipo_rimessa.mai
        Else
            AVERE = CLng(-interessi_competenza)
            DARE = 0
            INTESTAZIONE = "Storno capital. debitori "
            tipo_operazione = tipo_operazione.storno_avere
            rimessa = RIMESSA_AVERE
            ' A reversal starts the ordering key at 1, so it differs by exactly one unit from a
            ' booking of the same kind and periods, whose key starts at 0.
            l_flag_ordine = 1L
        End If
        ' The extra label goes between the fixed prefix and the period text, followed by a single
        ' space, for example "Capital. debitori extra 2-2012".
        If intra_extra_flag Then
            If Not String.IsNullOrEmpty(intra_extra_string) Then
                INTESTAZIONE = INTESTAZIONE & Trim(intra_extra_string) & " "
            End If
        End If
        riga = New riga_movimenti
        'Se i periodi sono diversi assegno l'intestazione ..., se sono uguali assegno l'intestazione con solo un periodo
        If (anno_iniziale = anno_finale) And (quarto_iniziale = quarto_finale) Then
            INTESTAZIONE = INTESTAZIONE & quarto_iniziale.ToString & "-" & anno_iniziale.ToString
        Else
            INTESTAZIONE = INTESTAZIONE & "da " & quarto_iniziale.ToString & "-" & anno_iniziale.ToString & " a " & _
                         quarto_finale.ToString & "-" & anno_finale.ToString
        End If

        ' The ordering key adds an operation factor to per-period factors from the final and
        ' initial quarters. Debit interest uses factor 2; credit interest uses 1, CMS 3 and spese
        ' 4.
        l_flag_ordine += 2L * variabili_globali.FATTORE_ORDINE_OPERAZIONE_LUT + _
                        variabili_globali.FATTORE_ORDINE_FINALE_LUT(anno_finale - ANNO_OFFSET, quarto_finale - 1) + _
                        variabili_globali.FATTORE_ORDINE_INIZIALE_LUT(anno_iniziale - ANNO_OFFSET, quarto_iniziale - 1)


        ' Both dates are data_capital, and the availability date is derived from them and the
        ' operation type.
        riga.SetAllData(data_capital, data_capital, DARE, AVERE, tipo_operazione, rimessa, 0, 0, riga_movimenti.CalcolaDataDisponibilità(data_capital, data_capital, tipo_operazione), INTESTAZIONE, "")

        riga.flag_ordine = l_flag_ordine
        ' Lists are created on first use, so every capitalization landing in the same quarter
        ' (debit, CMS, spese, credit) appends to one shared list.
        If IsNothing(lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1)) Then
            lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1) = New List(Of riga_movimenti)
        End If
        lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1).Add(riga)
        ' Slot 0 of the third dimension belongs to debit interest. The check runs on every call,
        ' even without intra_extra_flag, and only after the row has been appended. A caller
        ' catching the exception therefore still finds the row in lista_capitalizzazioni. Once a
        ' flagged call has filled the slot, any later call for the same final quarter throws.
        If Not IsNothing(lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 0)) Then
            Throw New ApplicationException("Aggiorna_capitalizzazioni_debitori(): trovata lista competenze già allocata per il periodo " & quarto_finale.ToString & "-" & anno_finale.ToString)
        Else
            If intra_extra_flag Then
                lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 0) = riga
            End If
        End If
        riga = Nothing
        INTESTAZIONE = Nothing
    End Sub
    ''' <summary>
    ''' Follows the same steps as the debit booking, but for CMS. Only the label prefix, the
    ''' operation type taken from tipo_competenza.CMS, factor 3 in the ordering key and slot 1 of
    ''' lista_competenze differ.
    ''' </summary>
    Public Shared Sub Aggiorna_capitalizzazioni_CMS(ByVal interessi_competenza As Double, _
                                                          ByVal lista_capitalizzazioni(,) As List(Of riga_movimenti), _
                                                          ByVal lista_competenze(,,) As riga_movimenti, _
                                                          ByVal RIMESSA_AVERE As tipo_rimessa, _
                                                          ByVal anno_iniziale As Integer, ByVal quarto_iniziale As Byte, _
                                                          ByVal anno_finale As Integer, ByVal quarto_finale As Byte, _
                                                          ByVal anno_capital As Integer, ByVal quarto_capital As Byte, _
                                                          ByVal data_capital As Date, _
                                                          Optional ByVal intra_extra_flag As Boolean = False, Optional ByVal intra_extra_string As String = "")

        Dim riga As riga_movimenti
        Dim INTESTAZIONE As String
        Dim DARE As Int64
        Dim AVERE As Int64
        DARE = 0 : AVERE = 0 : INTESTAZIONE = ""
        'Per evitare problemi di precisione nel calcolo
        Dim l_flag_ordine As Int64 = 0L

        Dim rimessa As tipo_rimessa
        Dim tipo_operazione As tipo_operazione
        If interessi_competenza >= 0 Then
            DARE = CLng(interessi_competenza)
            AVERE = 0
            INTESTAZIONE = "Capital. CMS "
            tipo_operazione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS)
            rimessa = tipo_rimessa.mai
        Else
            AVERE = CLng(-interessi_competenza)
            DARE = 0
            INTESTAZIONE = "Storno capital. CMS "
            tipo_operazione = tipo_operazione.storno_avere
            rimessa = RIMESSA_AVERE
            l_flag_ordine = 1L
        End If
        If intra_extra_flag Then
            If Not String.IsNullOrEmpty(intra_extra_string) Then
                INTESTAZIONE = INTESTAZIONE & Trim(intra_extra_string) & " "
            End If
        End If
        riga = New riga_movimenti
        'Se i periodi sono diversi assegno l'intestazione ..., se sono uguali assegno l'intestazione con solo un periodo
        If (anno_iniziale = anno_finale) And (quarto_iniziale = quarto_finale) Then
            INTESTAZIONE = INTESTAZIONE & quarto_iniziale.ToString & "-" & anno_iniziale.ToString
        Else
            INTESTAZIONE = INTESTAZIONE & "da " & quarto_iniziale.ToString & "-" & anno_iniziale.ToString & " a " & _
                         quarto_finale.ToString & "-" & anno_finale.ToString
        End If

        ' Factor 3 separates CMS rows from debit (2), credit (1) and spese (4) rows that share the
        ' same periods.
        l_flag_ordine += 3L * variabili_globali.FATTORE_ORDINE_OPERAZIONE_LUT + _
                        variabili_globali.FATTORE_ORDINE_FINALE_LUT(anno_finale - ANNO_OFFSET, quarto_finale - 1) + _
                        variabili_globali.FATTORE_ORDINE_INIZIALE_LUT(anno_iniziale - ANNO_OFFSET, quarto_iniziale - 1)


        riga.SetAllData(data_capital, data_capital, DARE, AVERE, tipo_operazione, rimessa, 0, 0, riga_movimenti.CalcolaDataDisponibilità(data_capital, data_capital, tipo_operazione), INTESTAZIONE, "")

        riga.flag_ordine = l_flag_ordine
        If IsNothing(lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1)) Then
            lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1) = New List(Of riga_movimenti)
        End If
        lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1).Add(riga)
        ' Slot 1 holds the CMS row, with the same check-after-append order as the debit booking.
        If Not IsNothing(lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 1)) Then
            Throw New ApplicationException("Aggiorna_capitalizzazioni_CMS(): trovata lista competenze già allocata per il periodo " & quarto_finale.ToString & "-" & anno_finale.ToString)
        Else
            If intra_extra_flag Then
                lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 1) = riga
            End If
        End If
        riga = Nothing
        INTESTAZIONE = Nothing
    End Sub

    ''' <summary>
    ''' Books quarterly charges from a saldo that is already in whole units, with the opposite sign
    ''' convention to the interest bookings. A zero or negative saldo is a charge in dare for
    ''' -saldo, so -1500 gives DARE 1500; a positive saldo is a reversal in avere with
    ''' RIMESSA_AVERE. It uses factor 4 in the ordering key and slot 2 of lista_competenze.
    ''' </summary>
    Public Shared Sub Aggiorna_capitalizzazioni_spese(ByVal saldo As Int64, _
                                                        ByVal lista_capitalizzazioni(,) As List(Of riga_movimenti), _
                                                        ByVal lista_competenze(,,) As riga_movimenti, _
                                                        ByVal RIMESSA_AVERE As tipo_rimessa, _
                                                        ByVal anno_iniziale As Integer, ByVal quarto_iniziale As Byte, _
                                                        ByVal anno_finale As Integer, ByVal quarto_finale As Byte, _
                                                        ByVal anno_capital As Integer, ByVal quarto_capital As Byte, _
                                                        ByVal data_capital As Date, _
                                                        Optional ByVal intra_extra_flag As Boolean = False, Optional ByVal intra_extra_string As String = "")

        Dim riga As riga_movimenti
        Dim INTESTAZIONE As String
        Dim DARE As Int64, AVERE As Int64

        DARE = 0 : AVERE = 0 : INTESTAZIONE = ""
        Dim rimessa As tipo_rimessa
        Dim tipo_operazione As tipo_operazione
        'Per evitare problemi di precisione nel calcolo
        Dim l_flag_ordine As Int64 = 0L

        ' A zero saldo falls here and produces a charge row with a zero amount.
        If saldo <= 0 Then
            DARE = -saldo
            AVERE = 0
            tipo_operazione = tipo_operazione.spese_trimestrali
            INTESTAZIONE = "Capital. spese "
            rimessa = tipo_rimessa.mai
        Else
            AVERE = saldo
            DARE = 0
            tipo_operazione = tipo_operazione.storno_avere
            INTESTAZIONE = "Capital. storni (avere) "
            rimessa = RIMESSA_AVERE
            l_flag_ordine = 1L
        End If
        If intra_extra_flag Then
            If Not String.IsNullOrEmpty(intra_extra_string) Then
                INTESTAZIONE = INTESTAZIONE & Trim(intra_extra_string) & " "
            End If
        End If
        riga = New riga_movimenti
        'Se i periodi sono diversi assegno l'intestazione ..., se sono uguali assegno l'intestazione con solo un periodo
        If (anno_iniziale = anno_finale) And (quarto_iniziale = quarto_finale) Then
            INTESTAZIONE = INTESTAZIONE & quarto_iniziale.ToString & "-" & anno_iniziale.ToString
        Else
            INTESTAZIONE = INTESTAZIONE & "da " & quarto_iniziale.ToString & "-" & anno_iniziale.ToString & " a " & _
                         quarto_finale.ToString & "-" & anno_finale.ToString
        End If

        l_flag_ordine += 4L * variabili_globali.FATTORE_ORDINE_OPERAZIONE_LUT + _
                        variabili_globali.FATTORE_ORDINE_FINALE_LUT(anno_finale - ANNO_OFFSET, quarto_finale - 1) + _
                        variabili_globali.FATTORE_ORDINE_INIZIALE_LUT(anno_iniziale - ANNO_OFFSET, quarto_iniziale - 1)


        riga.SetAllData(data_capital, data_capital, DARE, AVERE, tipo_operazione, rimessa, 0, 0, riga_movimenti.CalcolaDataDisponibilità(data_capital, data_capital, tipo_operazione), INTESTAZIONE, "")

        riga.flag_ordine = l_flag_ordine
        If IsNothing(lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1)) Then
            lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1) = New List(Of riga_movimenti)
        End If
        lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1).Add(riga)
        ' Slot 2 holds the spese row; the row is already in lista_capitalizzazioni when this
        ' throws.
        If Not IsNothing(lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 2)) Then
            Throw New ApplicationException("Aggiorna_capitalizzazioni_spese(): trovata lista competenze già allocata per il periodo " & quarto_finale.ToString & "-" & anno_finale.ToString)
        Else
            If intra_extra_flag Then
                lista_competenze(anno_finale - ANNO_OFFSET, quarto_finale - 1, 2) = riga
            End If
        End If


        riga = Nothing
        INTESTAZIONE = Nothing

    End Sub


    ''' <summary>
    ''' Rebuilds lista_tassi_finale from scratch. The old list is emptied before the caller's
    ''' reference is replaced, so any other holder of that list sees it empty. Each condition row
    ''' becomes a riga_valori_competenza with its fido note reset.
    ''' </summary>
    Public Shared Sub Genera_master_tassi(ByRef lista_tassi_finale As List(Of riga_valori_competenza), _
                                            ByVal lista_tassi_iniziale As List(Of riga_condizioni_competenza), _
                                            ByVal l_silent As Boolean, _
                                            Optional ByVal lista_fidi As List(Of riga_condizioni_competenza) = Nothing)

        'Questa funzione produce il file dei coefficienti che serviranno durante i calcoli successivi
        If Not IsNothing(lista_tassi_finale) Then
            If lista_tassi_finale.Count > 0 Then
                lista_tassi_finale.Clear()
            End If
            lista_tassi_finale = Nothing
        End If
        'Istanziazione del file dei tassi master
        lista_tassi_finale = New List(Of riga_valori_competenza)
        Dim riga As riga_valori_competenza
        Dim riga_iniziale As riga_condizioni_competenza

        'Fase di ricopiatura delle righe dalla lista iniziale
        If Not IsNothing(lista_tassi_iniziale) Then
            For Each riga_iniziale In lista_tassi_iniziale
                riga = New riga_valori_competenza(riga_iniziale)
                riga_valori_competenza.ResetNotaFido(riga)
                lista_tassi_finale.Add(riga)
                riga = Nothing
            Next
        End If
        ' An empty master list returns here, so Aggiungi_fidi never runs on an empty tassi list.
        If lista_tassi_finale.Count = 0 Then Exit Sub

        'Rinumero le note dei fidi solo se non è stato inserito nessun fido, 
        'Sennò la numerazione dei fidi segue la numerazione delle colonne nella griglia lato utente
        If (IsNothing(lista_fidi)) OrElse (lista_fidi.Count = 0) Then
            Dim j As Integer
            ' Date = Nothing is 1/1/0001, so the last row always starts a new date unless its
            ' decorrenza equals that value.
            Dim saved_riga_tassi_decorrenza As Date = Nothing
            ' Walking backwards updates the note on the last row of each run of equal decorrenza.
            ' For dates D1, D1, D2, indices 2 and 1 are updated and index 0 is skipped.
            For j = lista_tassi_finale.Count - 1 To 0 Step -1
                If (saved_riga_tassi_decorrenza <> lista_tassi_finale(j).decorrenza) Then
                    saved_riga_tassi_decorrenza = lista_tassi_finale(j).decorrenza
                    riga_valori_competenza.AggiornaNotaFido(lista_tassi_finale(j))
                End If
            Next
        Else
            Aggiungi_fidi(lista_tassi_finale, lista_fidi, l_silent)
        End If

    End Sub

    ''' <summary>
    ''' Handles the fidi from the latest to the earliest. For each one it makes sure the tassi list
    ''' has a block of rows at the fido's decorrenza, then puts the fido's limite into every date
    ''' block from there up to the block where the following fido starts. Across iterations t only
    ''' moves toward the start of the list, which is why both lists must be sorted by ascending
    ''' date. All insertions go after t, so indices at or below t stay valid.
    ''' </summary>
    Private Shared Sub Aggiungi_fidi(ByRef lista_tassi As List(Of riga_valori_competenza), _
                                        ByVal lista_fidi As List(Of riga_condizioni_competenza), _
                                        ByVal l_silent As Boolean)

        'This subrutine assumes that both list are ordered by date
        'In the numeration of notes, it modifies the position of fidi too, in comparison with interests
        '12/06/2014 Fixed numeration of fidi notes
        Dim k As Integer, n As Integer, t As Integer, back_t As Integer, t_first_equal As Integer
        Dim riga_tassi_newrow As riga_valori_competenza = Nothing
        Dim saved_riga_tassi As riga_valori_competenza

        t = lista_tassi.Count - 1
        funzioni_generali.Abilita_cursore_attesa()
        n = lista_fidi.Count - 1
        While n >= 0
            'I am in a date of TASSI where fido starts or after
            While t >= 0
                ' After this loop t is the last index dated before the fido, or -1 if there is
                ' none; the next, earlier fido continues from this t.
                If lista_tassi.Item(t).decorrenza < lista_fidi.Item(n).decorrenza Then Exit While
                t -= 1
            End While
            ' A copy of the tassi block is needed when the fido starts on a date no tassi row has:
            ' between two tassi dates, or after the last one for the latest fido only. With t = -1
            ' nothing is copied.
            If (((t + 1 > lista_tassi.Count - 1) And (n = lista_fidi.Count - 1))) _
                    OrElse _
                    ((t + 1 <= lista_tassi.Count - 1) AndAlso (lista_tassi(t + 1).decorrenza <> lista_fidi.Item(n).decorrenza)) Then

                ' The rates in force just before the fido's date are copied to that date, so the
                ' new block starts from the same conditions.
                If t > 0 Then
                    'I am already in a positive date of TASSI where fido starts or after: USE IT
                    t_first_equal = t
                    While t_first_equal >= 1
                        If lista_tassi(t_first_equal - 1).decorrenza <> lista_tassi(t).decorrenza Then Exit While
                        t_first_equal -= 1
                    End While
                    ' Example: rows 3 to 5 share date C and t = 5. Clones of rows 3, 4 and 5 get
                    ' the fido date and are inserted at 6, 7 and 8. Inserting after t leaves
                    ' indices 3 to 5 unchanged, so each clone is read from an original row.
                    For back_t = t_first_equal To t
                        riga_tassi_newrow = lista_tassi(back_t).Clone
                        riga_valori_competenza.ResetNotaFido(riga_tassi_newrow)
                        riga_tassi_newrow.decorrenza = lista_fidi(n).decorrenza
                        lista_tassi.Insert(t + back_t - t_first_equal + 1, riga_tassi_newrow)
                    Next

                ElseIf t = 0 Then
                    ' With t = 0, the only row before the fido's date is row 0.
                    riga_tassi_newrow = lista_tassi(0).Clone
                    riga_valori_competenza.ResetNotaFido(riga_tassi_newrow)
                    riga_tassi_newrow.decorrenza = lista_fidi(n).decorrenza
                    lista_tassi.Insert(t + 1, riga_tassi_newrow)
                End If
                riga_tassi_newrow = Nothing
            End If
            ' This block runs only when some row lies after t, that is, at or after the fido's
            ' date.
            If t + 1 <= lista_tassi.Count - 1 Then
                t_first_equal = t
                While t_first_equal + 1 <= lista_tassi.Count - 1
                    ' This is a reference comparison with the row saved for the previous, later
                    ' fido. The walk stops at the first row of that fido's date, so each limite
                    ' reaches only the blocks up to the next fido's date. For the latest fido
                    ' saved_riga_tassi is still Nothing, so the walk runs to the end of the list.
                    If lista_tassi(t_first_equal + 1) Is saved_riga_tassi Then Exit While
                    t_first_equal += 1
                    ' t_first_equal is passed ByRef and comes back on the last row of the block
                    ' just handled, including any inserted rows, so each pass moves on to the next
                    ' date block.
                    Aggiorna_blocco_stessa_decorrenza(t_first_equal, lista_tassi, lista_fidi(n).limite)
                End While
                ' Taken after the insertions, this is the first row at this fido's date. Held as a
                ' reference, it still identifies that row when later insertions shift the indices.
                saved_riga_tassi = lista_tassi(t + 1)
            End If
            n -= 1
        End While
        For k = 0 To lista_tassi.Count - 1
            If (lista_tassi(k).decorrenza >= lista_fidi(0).decorrenza) Then Exit For
        Next
        funzioni_generali.Ripristina_cursore()

    End Sub

    ''' <summary>
    ''' Puts limite into the block of rows that share lista(k)'s decorrenza, assumed sorted by
    ''' ascending limite. If an equal limite exists, only its fido note is updated. A missing limite
    ''' is inserted before the first higher one, copying that row's parametro and tipo. The routine
    ''' then makes sure the block ends with a row at Int64.MaxValue and returns k on the block's
    ''' last index.
    ''' </summary>
    Private Shared Sub Aggiorna_blocco_stessa_decorrenza(ByRef k As Integer, _
                                                            ByRef lista As List(Of riga_valori_competenza), _
                                                            ByVal limite As Int64)
        'This subroutine adds a block (stesso_giorno)  with a new limit into a list of date-ordered tassi
        'Every new item is created if the limite is not present for a decorrenza
        '11/05/2009 copiato, da Aggiorna_blocco_stesso_limite, qua è più semplice dato che la data è sempre la stessa
        '09/06/2014 resa sicura perchè il tasso corrente poteva essere diverso da zero per tutta la lunghezza dell'ultimo blocco ed alla fine era necessario inserire una nuova riga al limite massimo. In questo caso il contatore era messo nella prima riga del blocco e non in quella nuova riga che doveva essere conteggiata come campione per il calcolo del nuovo numero per le note fidi
        Dim DECORRENZA As Date
        Dim riga As riga_valori_competenza
        Dim new_k As Integer
        Dim trovato_limite As Integer = 0
        Dim pos_trovato As Integer

        ' A negative k or an empty list leaves both k and the list untouched.
        If ((k < 0) Or (lista.Count = 0)) Then
            Exit Sub
        End If

        DECORRENZA = lista(k).decorrenza

        riga = Nothing
        pos_trovato = k
        ' On exit, trovato_limite is 2 if the limite was found and 1 if a higher limite sits at k.
        ' It is 0 if every limit in the block was lower; k is then the first index past the block.
        While (k <= lista.Count - 1) AndAlso (lista(k).decorrenza = DECORRENZA)
            If lista(k).limite = limite Then
                riga_valori_competenza.AggiornaNotaFido(lista(k))
                trovato_limite = 2
                pos_trovato = k
                Exit While
            Else
                If lista(k).limite < limite Then
                    k += 1
                ElseIf lista(k).limite > limite Then
                    trovato_limite = 1
                    Exit While
                End If
            End If
        End While


        If trovato_limite = 1 Then
            riga = New riga_valori_competenza
            riga.decorrenza = DECORRENZA
            riga.limite = limite
            riga_valori_competenza.AggiornaNotaFido(riga)
            riga.parametro = lista(k).parametro
            riga.tipo = lista(k).tipo
            lista.Insert(k, riga)
            ' pos_trovato points to the higher row, now shifted to k+1, not to the inserted row.
            pos_trovato = k + 1
        Else
            If (trovato_limite = 0) Then
                'Devo controllare se il blocco è tutto zero da K al limite massimo ed oltre, quindi inserire una nuova riga dopo K segnando al massimo limite e col limite precedente lo stesso tasso
                Dim trovato_un_record_successivo As Boolean
                Dim jj As Integer
                Dim inserito_limite As Boolean = False
                ' Example: block C holds limits 0, 10000 and MaxValue with parametri a, b and c,
                ' and block D after it holds 0 and 3000. Adding 6000 to D searches back from D/0
                ' and first reaches C/MaxValue, so it inserts D/6000 with c. The next pass inserts
                ' D/MaxValue with c and then stops. The loop also stops when no earlier row has a
                ' higher limit.
                While lista(k - 1).limite < Int64.MaxValue
                    trovato_un_record_successivo = False
                    For jj = k - 2 To 0 Step -1
                        If lista(jj).limite > lista(k - 1).limite Then
                            riga = New riga_valori_competenza
                            riga.decorrenza = DECORRENZA
                            ' The first higher limit found takes the new limite and its fido note;
                            ' later rows take the found limit and get an empty note.
                            If ((lista(jj).limite >= limite) And (Not inserito_limite)) Then
                                riga.limite = limite
                                riga_valori_competenza.AggiornaNotaFido(riga)
                                inserito_limite = True
                            Else
                                riga.nota = ""
                                riga.limite = lista(jj).limite
                            End If
                            riga.tipo = lista(k - 1).tipo
                            riga.parametro = lista(jj).parametro
                            lista.Insert(k, riga)
                            pos_trovato = k
                            k += 1
                            trovato_un_record_successivo = True
                            Exit For
                        End If
                    Next
                    If Not trovato_un_record_successivo Then Exit While
                End While
            End If
        End If
        ' Restarts from the last row touched and moves to the last row of the block.
        k = pos_trovato
        'in ogni caso alla fine metto alla posizione originale k la riga campione originale con data
        While k + 1 <= lista.Count - 1
            If lista(k + 1).decorrenza <> DECORRENZA Then
                Exit While
            End If
            k += 1
        End While

        ' Final pass: while the block's last row is below Int64.MaxValue, it appends a row with
        ' the next higher limit and its parametro, taken from the nearest earlier row, and keeps
        ' the same tipo. It stops at MaxValue, or when no earlier row has a higher limit.
        While (lista(k).decorrenza = DECORRENZA) And (lista(k).limite < Int64.MaxValue)
            riga = Nothing
            For new_k = k - 1 To 0 Step -1
                If lista(new_k).limite > lista(k).limite Then
                    riga = New riga_valori_competenza
                    riga.decorrenza = DECORRENZA
                    riga.limite = lista(new_k).limite
                    riga.nota = ""
                    riga.tipo = lista(k).tipo
                    riga.parametro = lista(new_k).parametro
                    Exit For
                End If
            Next
            If Not IsNothing(riga) Then
                k += 1
                lista.Insert(k, riga)
                pos_trovato = k
            End If
            If (k > lista.Count - 1) Or IsNothing(riga) Then Exit While
        End While

    End Sub
#Region "Utilities griglia"
    ''' <summary>
    ''' Grid that Aggiungi_riga and Scrivi_cella write to, using the shared row and column cursor.
    ''' </summary>
    Private WithEvents m_DataGrid As DataGridView

    ''' <summary>
    ''' Disposes and removes every row and column of the given grid, then resets the cursor. A
    ''' Nothing grid leaves everything unchanged, including the cursor.
    ''' </summary>
    Public Sub Pulisci_Griglia(ByVal l_DataGrid As DataGridView)

        If IsNothing(l_DataGrid) Then
            Exit Sub
        End If
        Dim l_row As DataGridViewRow
        Dim l_column As DataGridViewColumn

        If l_DataGrid.Rows.Count > 0 Then
            For Each l_row In l_DataGrid.Rows
                l_row.Dispose()
            Next l_row
            l_DataGrid.Rows.Clear()
        End If
        If l_DataGrid.Columns.Count > 0 Then
            For Each l_column In l_DataGrid.Columns
                l_column.Dispose()
            Next
            l_DataGrid.Columns.Clear()
        End If
        ' A row index of -1 makes the next Scrivi_cella add a row before writing anything.
        m_row_index = -1
        m_col_index = 0
    End Sub

    ''' <summary>
    ''' Adds one row and moves the cursor to its first column. This assumes rows are added only here
    ''' since the last clear, so the new row's index is m_row_index + 1.
    ''' </summary>
    Private Sub Aggiungi_riga()

        m_DataGrid.Rows.Add()
        'con add già figlia si aggiunte subito
        m_row_index += 1
        m_col_index = 0
    End Sub

    ''' <summary>
    ''' Writes the value, its format tag and its alignment into the cursor cell, then moves one
    ''' column right. Example with 3 columns after a clear: writes go to (0,0), (0,1) and (0,2), and
    ''' the fourth adds a row and writes to (1,0). The grid needs at least one column; with none,
    ''' the loop condition stays true after every added row.
    ''' </summary>
    Private Sub Scrivi_cella(ByVal value As Object, _
                                Optional ByVal tag As tipo_formato = tipo_formato.testo, _
                                Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet)

        'All'inizio deve dare come indice della colonna la 0 per cui 0> NumColonne-1 = -1
        While (m_col_index >= m_DataGrid.ColumnCount) Or (m_row_index < 0)
            Aggiungi_riga()
        End While

        With m_DataGrid
            .Rows(m_row_index).Cells(m_col_index).Value = value
            .Rows(m_row_index).Cells(m_col_index).Tag = tag
            .Rows(m_row_index).Cells(m_col_index).Style.Alignment = alignment

        End With
        m_col_index += 1

    End Sub
#End Region


    ''' <summary>
    ''' Unlike the other bookings, this one has no intra/extra label and no lista_competenze slot,
    ''' and its ordering key uses factor 1.
    ''' </summary>
    Public Shared Sub Aggiorna_capitalizzazioni_creditori(ByVal interessi_competenza As Double, _
                                                          ByVal lista_capitalizzazioni(,) As List(Of riga_movimenti), _
                                                          ByVal RIMESSA_AVERE As tipo_rimessa, _
                                                          ByVal aliquota_fiscale As Double, _
                                                          ByVal dettagli_creditori(,) As dati_creditori, _
                                                          ByVal anno_iniziale As Integer, ByVal quarto_iniziale As Byte, _
                                                          ByVal anno_finale As Integer, ByVal quarto_finale As Byte, _
                                                          ByVal anno_capital As Integer, ByVal quarto_capital As Byte, _
                                                          ByVal data_capital As Date, ByVal data_capital_effettiva As Date, _
                                                          ByVal mantieni_creditori As Boolean)
        ' Same booking as the debit one, for credit interest: a positive amount is credited net of
        ' the withholding tax (aliquota_fiscale is a fraction), a negative one is reversed in dare.
        ' The gross, the tax and the rate are kept in dettagli_creditori for the final quarter.
        ' mantieni_creditori only tells that the amount is the bank's own gross interest.
        Dim riga As riga_movimenti
        Dim INTESTAZIONE As String
        Dim DARE As Int64, AVERE As Int64, RITENUTA As Int64
        DARE = 0 : AVERE = 0 : RITENUTA = 0 : INTESTAZIONE = ""
        'Per evitare problemi di precisione nel calcolo
        Dim l_flag_ordine As Int64 = 0L

        Dim rimessa As tipo_rimessa
        Dim tipo_operazione As tipo_operazione
        If interessi_competenza >= 0 Then
            ' The withholding is computed on the rounded gross and then rounded again. For
            ' example, 1000.4 rounds to 1000; times 0.26 this gives RITENUTA 260 and AVERE 740. A
            ' negative amount has no withholding, so RITENUTA stays 0.
            RITENUTA = CLng(CLng(interessi_competenza) * aliquota_fiscale)
            AVERE = CLng(interessi_competenza) - RITENUTA
            DARE = 0
            INTESTAZIONE = "Capital. creditori "
            tipo_operazione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito)
            ' Here the booking takes the caller's RIMESSA_AVERE and the reversal takes rimessa
            ' mai, the mirror image of the debit case.
            rimessa = RIMESSA_AVERE
        Else
            DARE = CLng(-interessi_competenza)
            AVERE = 0
            INTESTAZIONE = "Storno capital. creditori "
            tipo_operazione = tipo_operazione.storno_dare
            rimessa = tipo_rimessa.mai
            l_flag_ordine = 1L
        End If
        riga = New riga_movimenti
        'Se i periodi sono diversi assegno l'intestazione ..., se sono uguali assegno l'intestazione con solo un periodo
        If (anno_iniziale = anno_finale) And (quarto_iniziale = quarto_finale) Then
            INTESTAZIONE = INTESTAZIONE & quarto_iniziale.ToString & "-" & anno_iniziale.ToString
        Else
            INTESTAZIONE = INTESTAZIONE & "da " & quarto_iniziale.ToString & "-" & anno_iniziale.ToString & " a " & _
                         quarto_finale.ToString & "-" & anno_finale.ToString
        End If

        l_flag_ordine += 1L * variabili_globali.FATTORE_ORDINE_OPERAZIONE_LUT + _
                        variabili_globali.FATTORE_ORDINE_FINALE_LUT(anno_finale - ANNO_OFFSET, quarto_finale - 1) + _
                        variabili_globali.FATTORE_ORDINE_INIZIALE_LUT(anno_iniziale - ANNO_OFFSET, quarto_iniziale - 1)

        riga.SetAllData(data_capital, data_capital, DARE, AVERE, tipo_operazione, rimessa, 0, 0, riga_movimenti.CalcolaDataDisponibilità(data_capital, data_capital, tipo_operazione), INTESTAZIONE, "")

        riga.flag_ordine = l_flag_ordine
        If IsNothing(lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1)) Then
            lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1) = New List(Of riga_movimenti)
        End If
        lista_capitalizzazioni(anno_capital - ANNO_OFFSET, quarto_capital - 1).Add(riga)

        'dettagli dei creditori del periodo
        With dettagli_creditori(anno_finale - ANNO_OFFSET, quarto_finale - 1)
            .interessi_lordi = CLng(interessi_competenza)
            .ritenuta_fiscale = RITENUTA
            .aliquota_fiscale = aliquota_fiscale
            .data_aliquota = data_capital_effettiva
            .anno_iniziale = anno_iniziale
            .quarto_iniziale = quarto_iniziale
            .anno_finale = anno_finale
            .quarto_finale = quarto_finale
            .data_capital = data_capital
        End With
        riga = Nothing
        INTESTAZIONE = Nothing
    End Sub
End Class
