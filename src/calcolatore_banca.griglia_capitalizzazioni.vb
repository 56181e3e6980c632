Partial Public Class calcolatore_banca
    Implements IDisposable

    ' *********************  METODI PER STAMPA CAPITALIZZAZIONI DEB/CR ******************************

    ' vettori che contengono i possibili rapporti di credito e debito per ciascun anno e trimestre
    ' vengono generati al momento di import o di calcolo automatico e poi vengono utilizzati sia per il visualizzazione
    ' a video che in fase di stampa

    ' indica la valute in cui vengono visualizzati i risultati delle capitalizzazioni

    ' serie di variabili che indicano lo stato corrente di compilazione della griglia

    ''' <summary>
    ''' Procedura per visualizzare su schermo la capitalizzazione richiesta
    '''
    ''' Parametri:
    ''' --> l_DataGrid: il controllo "DataGrid" in cui avverrà la visualizzazione della capitalizzazione
    ''' --> l_anno, l_quarto: trimestre di cui verrà mostrata la capitalizzazione
    ''' --> l_tipo_valuta: valuta in cui vengono mostrati gli importi
    ''' </summary>
    Sub Aggiorna_Griglia_Capitalizzazioni(ByVal l_DataGrid As DataGridView, ByVal l_anno As Integer, ByVal l_quarto As Byte, ByVal l_tipo_valuta As Byte)
        ' se non è impostato nessun controllo a cui collegare l'output, allora esce senza fare nulla
        If IsNothing(l_DataGrid) = True Then Exit Sub

        Dim l_str As String
        Dim l_cms As List(Of riga_movimenti)
        Dim l_test As List(Of riga_movimenti)

        ' ricavo debitori e creditori relativi all'anno di riferimento
        Dim l_debitori As List(Of riga_movimenti) = m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1)
        l_test = m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)

        ' legge puntatori ai vettori contenenti spese e commissione massimo scoperto
        l_cms = m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1)
        Dim l_spese As List(Of riga_movimenti) = m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1)

        ' imposta il controllo a cui dovrò collegare l'output
        m_DataGrid = l_DataGrid

        ' indica in che valuta effettuare la visualizzazione
        m_tipo_valuta = l_tipo_valuta

        ' definisce lo stile per le righe "testata" e le sottoscrive
        Dim l_style As New DataGridViewCellStyle()
        ' The font is built from the grid's own font, so the header and total rows keep its family
        ' and size and change only the weight.
        l_style.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        ' per prima cosa elimina tutte le righe e colonne già presenti
        Pulisci_Griglia(l_DataGrid)

        Dim l_risultato As Double

        ' imposta i valori di base per il controllo (nomi colonne, larghezza)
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
            ' Together with ReadOnly, this keeps users from editing cells; only the code writes
            ' values.
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ' Columns are added by hand below, and the grid is never bound to a data source.
            .AutoGenerateColumns = False
            .ShowCellErrors = True
            .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
        End With

        Dim i As Integer

        ' poi aggiunge le nuove colonne
        Dim newCol As DataGridViewTextBoxColumn
        ' Columns 1 to 5 hold the title, dates and amounts. Columns 6 and 7 hold the description
        ' and the note and are wider, and in Fill mode MinimumWidth keeps them from shrinking
        ' below these sizes.
        For i = 1 To 7
            newCol = New DataGridViewTextBoxColumn
            newCol.SortMode = DataGridViewColumnSortMode.NotSortable
            If i <= 3 Then
                newCol.Width = 80
                newCol.MinimumWidth = 80
            ElseIf i = 4 Or i = 5 Then
                newCol.Width = 80
                newCol.MinimumWidth = 80
            ElseIf i = 6 Then
                newCol.Width = 170
                newCol.MinimumWidth = 170
            ElseIf i = 7 Then
                newCol.Width = 250
                newCol.MinimumWidth = 250
            End If
            m_DataGrid.Columns.Add(newCol)
            newCol = Nothing
        Next

        ' prepara i dati che devono essere stampati: capitalizzazione debitore/creditore
        ' se non è presente alcun dato di capitalizzazione allora stampa una riga vuota
        If IsNothing(l_debitori) = True And IsNothing(l_test) = True And _
           IsNothing(l_cms) = True And IsNothing(l_spese) = True Then
            ' elimina tutte le colonne attuali prima dell'output
            For i = m_DataGrid.Columns.Count - 1 To 0 Step -1
                m_DataGrid.Columns(i).Dispose()
                m_DataGrid.Columns.RemoveAt(i)
            Next

            ' aggiunge le nuove colonne per scrivere la scritta "nessun dato di capitalizzazione"
            For i = 1 To 5
                newCol = New DataGridViewTextBoxColumn
                newCol.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(newCol)
                newCol = Nothing
            Next

            ' inizializza gli indici all'inizio della matrice da scrivere
            m_row_index = -1
            m_col_index = 0

            ' stampa la testata
            l_str = "TRIMESTRE "
            ' For quarter 2 of 2001 this produces "TRIMESTRE 2-2001".
            l_str = l_str & l_quarto.ToString & "-" & l_anno.ToString
            Scrivi_cella(l_str, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            ' passa alla prima colonna della riga successiva
            Aggiungi_riga()

            ' stampa la riga contenente la scritta "nessun dato di capitalizzazione"
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If

        ' se è presente almeno un supporto trattato allora stampa tutto
        l_str = "TRIMESTRE "
        l_str = l_str & l_quarto.ToString & "-" & l_anno.ToString
        Scrivi_cella(l_str, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        ' Caso 1: dati acquisiti in valuta non compatibile con quella richiesta dall'utente
        ' in questo caso effettua un cambio di valuta forzato in quanto a questo punto del programma
        ' il mantenimento dell'identità è inutile (anzi forviante)
        If m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_EURO And m_tipo_valuta = VALUTA_LIRE Then
            If IsNothing(l_test) = False Then riga_movimenti.Converti_Euro2Lira(l_test)
            If IsNothing(l_debitori) = False Then riga_movimenti.Converti_Euro2Lira(l_debitori)
            If IsNothing(l_cms) = False Then riga_movimenti.Converti_Euro2Lira(l_cms)
            If IsNothing(l_spese) = False Then riga_movimenti.Converti_Euro2Lira(l_spese)

            ' Recording the new currency for this quarter stops the next redisplay in the same
            ' currency from converting the lists again; the conversions run on the lists held in
            ' the quarterly arrays.
            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_LIRE
        ElseIf m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_LIRE And m_tipo_valuta = VALUTA_EURO Then
            If IsNothing(l_test) = False Then riga_movimenti.Converti_Lira2Euro(l_test)
            If IsNothing(l_debitori) = False Then riga_movimenti.Converti_Lira2Euro(l_debitori)
            If IsNothing(l_cms) = False Then riga_movimenti.Converti_Lira2Euro(l_cms)
            If IsNothing(l_spese) = False Then riga_movimenti.Converti_Lira2Euro(l_spese)

            m_capitalizzazioni_valuta(l_anno - ANNO_OFFSET, l_quarto - 1) = VALUTA_EURO
        End If

        ' *** CAPITALIZZAZIONE CREDITORE ***
        Scrivi_intestazione_capitalizzazioni()
        Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        ' Only Nothing prints the notice. An empty list writes no rows and no total, and only the
        ' column decrement below runs.
        If IsNothing(l_test) = True Then
            ' se non esiste capitalizzazione allore stampa una riga di avviso
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' passa alla riga successiva
            Aggiungi_riga()
        Else
            ' ciclo di stampa della capitalizzazione (dare=0 per i creditori)
            l_risultato = 0
            ' The running net is reset before each section's loop, so every total covers only that
            ' section's movements.
            For Each l_movimento As riga_movimenti In l_test
                l_risultato = l_risultato + l_movimento.avere - l_movimento.dare

                ' effettua l'output della capitalizzazione
                Scrivi_cella(l_movimento.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(l_movimento.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' passa alla riga successiva
                Aggiungi_riga()
                ' Each new row begins with an empty cell so the movement fields stay aligned under
                ' columns 2 to 7, leaving column 1 for the section titles.
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Next

            ' stampa il totale del trimestre a meno che non ci sia un elemento solo nella riga
            If l_test.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                ' The bold style is set on the whole current row before "Totale" is written, so
                ' the label and both amounts come out bold.
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' The net is the sum of avere minus dare, and it is shown as a positive figure in
                ' its own column; for example, dare 120 and avere 20 give -100, printed as 100
                ' under dare and 0 under avere.
                If l_risultato < 0 Then
                    Scrivi_cella(-l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            End If

            ' necessario per evitare l'inserimento fuorviante di una riga vuota, in effetti
            ' c'è un problema che impedisce l'corretto calcolo della colonna a cui si stà trovando
            ' alla fine della chiamata di "insert_row", tuttavia, per i nostri scopi, sotttraendo una colonna
            ' ove necessario si ottiene un comportamento ottimale (anche se bisogna stare un pò attenti in giro!)
            m_col_index = m_col_index - 1
        End If

        ' *** CAPITALIZZAZIONE DEBITORE ***
        Aggiungi_riga()
        ' Aggiungi_riga first moves past the last row of the previous section, so each title
        ' starts on a new row in column 1.
        Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        If IsNothing(l_debitori) = True Then
            ' se non esiste capitalizzazione allore stampa una riga di avviso
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' passa alla riga successiva
            Aggiungi_riga()
        Else
            ' ciclo di stampa della capitalizzazione (avere=0 per i debitori)
            l_risultato = 0
            For Each l_movimento As riga_movimenti In l_debitori
                l_risultato = l_risultato + l_movimento.avere - l_movimento.dare

                ' effettua l'output della capitalizzazione
                Scrivi_cella(l_movimento.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(l_movimento.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' passa alla riga successiva
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Next

            ' stampa il totale del trimestre a meno che non ci sia un elemento solo nella riga
            If l_debitori.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                ' At a net of zero both branches print 0 in both columns, so the <= here and the <
                ' in the credit section show the same result.
                If l_risultato <= 0 Then
                    Scrivi_cella(-l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            End If

            ' necessario per evitare l'inserimento fuorviante di una riga vuota, in effetti
            ' c'è un problema che impedisce l'corretto calcolo della colonna a cui si stà trovando
            ' alla fine della chiamata di "insert_row", tuttavia, per i nostri scopi, sotttraendo una colonna
            ' ove necessario si ottiene un comportamento ottimale (anche se bisogna stare un pò attenti in giro!)
            m_col_index = m_col_index - 1
        End If

        ' *** COMMISSIONE MASSIMO SCOPERTO ***
        Aggiungi_riga()
        Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        If IsNothing(l_cms) = True Then
            ' se non esiste capitalizzazione allore stampa una riga di avviso
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' passa alla riga successiva
            Aggiungi_riga()
        Else
            ' ciclo di stampa della capitalizzazione (avere=0 per i debitori)
            l_risultato = 0
            For Each l_movimento As riga_movimenti In l_cms
                l_risultato = l_risultato + l_movimento.avere - l_movimento.dare

                ' effettua l'output della capitalizzazione
                Scrivi_cella(l_movimento.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(l_movimento.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' passa alla riga successiva
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Next

            ' stampa il totale del trimestre a meno che non ci sia un elemento solo nella riga
            If l_cms.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If l_risultato <= 0 Then
                    Scrivi_cella(-l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            End If

            ' necessario per evitare l'inserimento fuorviante di una riga vuota, in effetti
            ' c'è un problema che impedisce l'corretto calcolo della colonna a cui si stà trovando
            ' alla fine della chiamata di "insert_row", tuttavia, per i nostri scopi, sotttraendo una colonna
            ' ove necessario si ottiene un comportamento ottimale (anche se bisogna stare un pò attenti in giro!)
            m_col_index = m_col_index - 1
        End If

        ' *** SPESE/STORNI/RETTIFICHE BANCA ***
        Aggiungi_riga()
        Scrivi_cella("Spese/storni/rettif. banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        If IsNothing(l_spese) = True Then
            ' se non esiste capitalizzazione allore stampa una riga di avviso
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            ' passa alla riga successiva
            Aggiungi_riga()
        Else
            ' ciclo di stampa della capitalizzazione (avere=0 per i debitori)
            l_risultato = 0
            For Each l_movimento As riga_movimenti In l_spese
                l_risultato = l_risultato + l_movimento.avere - l_movimento.dare

                ' effettua l'output della capitalizzazione
                Scrivi_cella(l_movimento.data, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.valuta, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.dare, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.avere, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(riga_movimenti.descrizione2stringa(l_movimento.descrizione), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_movimento.nota, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' passa alla riga successiva
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Next

            ' stampa il totale del trimestre a meno che non ci sia un elemento solo nella riga
            If l_spese.Count > 1 Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Totale", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                If l_risultato <= 0 Then
                    Scrivi_cella(-l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(0, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_risultato, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
            Else
                ' se non è presente alcun dato allora cancellal'ultima linea vuota aggiunta dal controllo
                m_DataGrid.Rows.RemoveAt(m_DataGrid.Rows.Count - 1)
            End If
        End If

        ' interrompe definitivamente il riferimento al range
        l_debitori = Nothing
        l_test = Nothing
        l_cms = Nothing
        l_spese = Nothing
    End Sub

End Class
