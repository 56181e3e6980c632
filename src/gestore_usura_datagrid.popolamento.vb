' Fills and refreshes a DataGridView that has one row per entry of m_trimestri, using lists of
' dati_usura that hold debit numbers, overdraft peaks and charges. Popola_Aggiorna_Griglia clears
' the grid and rebuilds every quarter row. It spreads any CMS flagged as an annual jump back over
' the quarters before it, appends a bold read-only totals row, then calls Aggiorna_Riga for each
' row and finally Aggiorna_Totali. The Aggiorna_Griglia_* methods rewrite one kind of value on the
' existing currency rows and rerun Aggiorna_Riga for each row. Every public rewriting method holds
' m_OnModifying True while writing and restores its entry value, and addresses rows as a
' zero-based index plus m_ROW_OFFSET.
Partial Public Class gestore_usura_datagrid



    ''' <summary>
    ''' Only stores the form and its combo and check boxes in fields for use elsewhere in the class;
    ''' although the parameters are ByRef, none of them is reassigned here.
    ''' </summary>
    Public Sub Add_Controls(ByRef l_controllo_form As Form_banca_usura, _
                            ByRef l_controllo_modifica_tipo_conto As ComboBox, _
                            ByRef l_controllo_tipo_caricamento_numeri As ComboBox, _
                            ByRef l_controllo_tipo_caricamento_competenze As ComboBox, _
                            ByRef l_controllo_tipo_riferimento_rettifiche As ComboBox, _
                            ByRef l_controllo_tipo_riduzione_rettifiche As ComboBox, _
                            ByRef l_controllo_rettifiche_coerenti As CheckBox, _
                            ByRef l_controllo_soglie_modificate As CheckBox)

        m_controllo_form = l_controllo_form

        m_controllo_tipo_conto = l_controllo_modifica_tipo_conto
        m_controllo_tipo_caricamento_numeri = l_controllo_tipo_caricamento_numeri
        m_controllo_tipo_caricamento_competenze = l_controllo_tipo_caricamento_competenze

        m_controllo_tipo_riferimento_rettifiche = l_controllo_tipo_riferimento_rettifiche
        m_controllo_tipo_riduzione_rettifiche = l_controllo_tipo_riduzione_rettifiche

        m_controllo_rettifiche_coerenti = l_controllo_rettifiche_coerenti
        m_controllo_soglie_modificate = l_controllo_soglie_modificate
    End Sub

    ''' <summary>
    ''' Writes value into the account-type column of data row row, which is zero-based and shifted
    ''' by m_ROW_OFFSET, and makes that cell current; a negative column index skips both steps. The
    ''' setters that follow use the same pattern, each for its own column.
    ''' </summary>
    Private Sub Aggiorna_TipoConto(ByVal row As Integer, ByVal value As Object)

        If m_Itipoconto >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itipoconto).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itipoconto)
        End If
    End Sub
    Private Sub Aggiorna_TipoRettifiche(ByVal row As Integer, ByVal value As Object)

        If m_Itiporettifiche >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itiporettifiche).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itiporettifiche)
        End If
    End Sub

    Private Sub Aggiorna_Numeri(ByVal row As Integer, ByVal value As Object)

        If m_Inumeri >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Inumeri).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Inumeri)
        End If
    End Sub

    Private Sub Aggiorna_Accordato(ByVal row As Integer, ByVal value As Object)

        If m_Iaccordato >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Iaccordato).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Iaccordato)
        End If
    End Sub


    Private Sub Aggiorna_MaxScoperto(ByVal row As Integer, ByVal value As Object)

        If m_Imaxscoperto >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Imaxscoperto).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Imaxscoperto)
        End If
    End Sub

    Private Sub Aggiorna_Interessi(ByVal row As Integer, ByVal value As Object)

        If m_Iinteressi >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Iinteressi).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Iinteressi)
        End If
    End Sub

    Private Sub Aggiorna_CMS(ByVal row As Integer, ByVal value As Object)

        If m_ICMS >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_ICMS).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_ICMS)
        End If
    End Sub

    Private Sub Aggiorna_Spese(ByVal row As Integer, ByVal value As Object)

        If m_Ispese >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Ispese).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Ispese)
        End If
    End Sub

    Private Sub Aggiorna_AltreSpese(ByVal row As Integer, ByVal value As Object)

        If m_Ialtrespese >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Ialtrespese).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Ialtrespese)
        End If
    End Sub


    ''' <summary>
    ''' Each correction setter checks only its own column index, so one negative index disables just
    ''' that setter and leaves the others working.
    ''' </summary>
    Private Sub Aggiorna_RettificaUsura_Interessi(ByVal row As Integer, ByVal value As Object)

        If m_Irettificausura_interessi >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_interessi).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_interessi)
        End If
    End Sub
    Private Sub Aggiorna_RettificaUsura_CMS(ByVal row As Integer, ByVal value As Object)

        If m_Irettificausura_CMS >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_CMS).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_CMS)
        End If
    End Sub
    Private Sub Aggiorna_RettificaUsura_spese(ByVal row As Integer, ByVal value As Object)

        If m_Irettificausura_spese >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_spese).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_spese)
        End If
    End Sub


    Private Sub Aggiorna_TegMedio(ByVal row As Integer, ByVal value As Object)

        If m_Itegmedio >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itegmedio).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Itegmedio)
        End If
    End Sub
    Private Sub Aggiorna_SogliaUsura(ByVal row As Integer, ByVal value As Object)

        If m_Isogliausura >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Isogliausura).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Isogliausura)
        End If
    End Sub

    Private Sub Aggiorna_SogliaCMS(ByVal row As Integer, ByVal value As Object)

        If m_IsogliaCMS >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_IsogliaCMS).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_IsogliaCMS)
        End If
    End Sub

    Private Sub Aggiorna_oneriNONannualizzati(ByVal row As Integer, ByVal value As Object)

        If m_INONannualizzati >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_INONannualizzati).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_INONannualizzati)
        End If
    End Sub
    Private Sub Aggiorna_RettificaUsura_NONannualizzati(ByVal row As Integer, ByVal value As Object)

        If m_Irettificausura_NONannualizzati >= 0 Then
            m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_NONannualizzati).Value = value
            m_usura_DataGrid.CurrentCell = m_usura_DataGrid.Rows.Item(row + m_ROW_OFFSET).Cells.Item(m_Irettificausura_NONannualizzati)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch with one row per m_trimestri entry. The two data lists are
    ''' read at the same position as the quarter, so each needs at least m_trimestri.Count items. An
    ''' account type outside 0..2, or a correction type outside 0..1, means that each row keeps its
    ''' current value. azzera_CMS writes 0 into every CMS cell.
    ''' </summary>
    Public Sub Popola_Aggiorna_Griglia(ByVal l_tipo_conto As tipo_conto_usura, _
                                       ByVal l_rettifiche As tipo_rettifica_competenze_usura, _
                                       ByVal l_dati_trimestrali_numeri As List(Of dati_usura), _
                                       ByVal l_dati_trimestrali_competenze As List(Of dati_usura), _
                                       Optional ByVal azzera_CMS As Boolean = False)

        funzioni_generali.Abilita_cursore_attesa()

        Dim ultimo_tipo_conto As Integer = 2
        Dim primo_tipo_conto As Integer = 0
        Dim lista_tipo_conto As List(Of tipo_conto_usura) = Nothing

        ' For an out-of-range account type, the types are read back from the current rows before
        ' the grid is cleared. Example: with three quarters and three currency rows the list has
        ' three items, so each rebuilt row keeps its own type; with two rows, or an empty grid,
        ' the count differs and every row falls back to type 0.
        If l_tipo_conto < primo_tipo_conto OrElse l_tipo_conto > ultimo_tipo_conto Then
            If m_usura_DataGrid.Rows.Count > 0 Then
                lista_tipo_conto = New List(Of tipo_conto_usura)
                With m_usura_DataGrid
                    ' Reading uses the previous m_ROW_OFFSET and ends at the first row that is
                    ' neither euro nor lire.
                    For i As Integer = m_ROW_OFFSET To (.Rows.Count - 1)
                        If Not ((IsRowEuro(i)) Or (IsRowLire(i))) Then
                            Exit For
                        End If
                        lista_tipo_conto.Add(CType(.Rows.Item(i).Cells.Item(m_Itipoconto).Value, tipo_conto_usura))
                    Next
                End With
            End If
            If IsNothing(lista_tipo_conto) OrElse lista_tipo_conto.Count <> m_trimestri.Count Then
                l_tipo_conto = CType(primo_tipo_conto, tipo_conto_usura)
            End If
        End If

        Dim ultima_rettifica As Integer = 1
        Dim prima_rettifica As Integer = 0
        Dim lista_rettifiche As List(Of tipo_rettifica_competenze_usura) = Nothing
        ' Same keep-existing logic for the correction type, with 0..1 as the valid range and 0 as
        ' the fallback.
        If l_rettifiche < prima_rettifica OrElse l_rettifiche > ultima_rettifica Then
            If m_usura_DataGrid.Rows.Count > 0 Then
                lista_rettifiche = New List(Of tipo_rettifica_competenze_usura)
                With m_usura_DataGrid
                    For i As Integer = m_ROW_OFFSET To (.Rows.Count - 1)
                        If Not ((IsRowEuro(i)) Or (IsRowLire(i))) Then
                            Exit For
                        End If
                        lista_rettifiche.Add(CType(.Rows.Item(i).Cells.Item(m_Itiporettifiche).Value, tipo_rettifica_competenze_usura))
                    Next
                End With
            End If
            If IsNothing(lista_rettifiche) OrElse lista_rettifiche.Count <> m_trimestri.Count Then
                l_rettifiche = CType(prima_rettifica, tipo_rettifica_competenze_usura)
            End If
        End If

        ' m_OnModifying is restored to its entry value at the end rather than to False, so a call
        ' made while it is already True leaves it True.
        Dim saltato_un_aggiornamento As Boolean = m_OnModifying
        m_OnModifying = True

        Pulisci_Griglia()

        ' Rows are rebuilt from the top; the lists above were read with the previous offset,
        ' before Pulisci_Griglia ran.
        m_ROW_OFFSET = 0

        Dim row_index As Integer = 0
        Dim index_competenze As Integer = 0

        m_salto_CMS = False
        ' row_index and index_competenze advance together, so row n, quarter n and item n of both
        ' data lists line up.
        For Each d As dati_trimestre In m_trimestri
            m_usura_DataGrid.Rows.Add()

            ' The row's date cell holds the quarter end from data_fine_solare, and the CMS rule
            ' below compares against that cell.
            Dim data As Date = dati_trimestre.data_fine_solare(d.anno, d.quarto)

            With m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index)
                .Cells.Item(m_Itrimestre).Value = data

                If l_tipo_conto >= primo_tipo_conto AndAlso l_tipo_conto <= ultimo_tipo_conto Then
                    .Cells.Item(m_Itipoconto).Value = l_tipo_conto
                Else
                    .Cells.Item(m_Itipoconto).Value = lista_tipo_conto(row_index)
                End If
                If l_rettifiche >= prima_rettifica AndAlso l_rettifiche <= ultima_rettifica Then
                    .Cells.Item(m_Itiporettifiche).Value = l_rettifiche
                Else
                    .Cells.Item(m_Itiporettifiche).Value = lista_rettifiche(row_index)
                End If

                Dim vale_fido As Long
                ' vale_fido starts at zero and is passed to IsExtraFido with the quarter-end date;
                ' for lire quarters it also goes through Converti_Euro2Lira before it is written
                ' as the granted amount.
                dati_ricalcolo.IsExtraFido(m_lista_fidi, data, 0, vale_fido)
                If d.tipo_valuta = VALUTA_LIRE Then

                    .Cells.Item(m_Itipovaluta).Value = STRINGA_LIRE
                    ' Lire quarters show numbers divided by 1000 and euro quarters show them
                    ' unchanged: 5,000,000 is shown as 5000 for lire and as 5,000,000 for euro.
                    ' Aggiorna_Griglia_Numeri applies the same scaling.
                    .Cells.Item(m_Inumeri).Value = l_dati_trimestrali_numeri.Item(index_competenze).numeri_debitori / 1000

                    riga_condizioni_competenza.Converti_Euro2Lira(vale_fido)
                Else
                    .Cells.Item(m_Itipovaluta).Value = STRINGA_EURO
                    .Cells.Item(m_Inumeri).Value = l_dati_trimestrali_numeri.Item(index_competenze).numeri_debitori / 1
                End If


                .Cells.Item(m_Iaccordato).Value = vale_fido

                .Cells.Item(m_Imaxscoperto).Value = l_dati_trimestrali_numeri.Item(index_competenze).massimo_scoperto

                ' Bank corrections are added to interest and CMS here and subtracted from expenses
                ' below, which moves them between columns. Example: interest 1000+50, CMS 200+20
                ' and expenses 300−70 give 1050, 220 and 230, still 1500 in total as long as CMS
                ' is not zeroed.
                .Cells.Item(m_Iinteressi).Value = (l_dati_trimestrali_competenze.Item(index_competenze).interessi_debitori + _
                                                  l_dati_trimestrali_competenze.Item(index_competenze).rettifica_banca_interessi)

                ' CMS is zeroed when azzera_CMS is set, for BdI_vigente quarters whose year is at
                ' or before the cutoff year, and for BdI_vig_cass_18 quarters ending on or before
                ' the cutoff date. Otherwise it is the CMS plus its bank correction.
                If (Not azzera_CMS) AndAlso (Not (((m_tipo = tipo_calcolo_usura.BdI_vigente) And (CDate(.Cells(m_Itrimestre).Value).Year <= 2005)) _
                                    OrElse _
                                    ((m_tipo = tipo_calcolo_usura.BdI_vig_cass_18) And _
                                     (CDate(.Cells(m_Itrimestre).Value) <= #3/31/1997#)))) _
                                    Then
                    .Cells.Item(m_ICMS).Value = (l_dati_trimestrali_competenze.Item(index_competenze).CMS + _
                                                 l_dati_trimestrali_competenze.Item(index_competenze).rettifica_banca_CMS)
                Else
                    .Cells.Item(m_ICMS).Value = 0
                End If
                ' The jump flag is recorded even when CMS was zeroed. The Tag "salto" marks the
                ' row for the redistribution pass, and m_salto_CMS records that at least one row
                ' has it. Other rows get an empty Tag, so every CMS Tag holds a string for the
                ' pass to compare.
                If l_dati_trimestrali_competenze.Item(index_competenze).salto_CMS_annuale Then
                    m_salto_CMS = True
                    .Cells.Item(m_ICMS).Tag = "salto"
                Else
                    .Cells.Item(m_ICMS).Tag = ""
                End If

                .Cells.Item(m_Ispese).Value = l_dati_trimestrali_competenze.Item(index_competenze).spese - (l_dati_trimestrali_competenze.Item(index_competenze).rettifica_banca_interessi + l_dati_trimestrali_competenze.Item(index_competenze).rettifica_banca_CMS)
                .Cells.Item(m_Ialtrespese).Value = l_dati_trimestrali_competenze.Item(index_competenze).altre_spese

                .Cells.Item(m_Irettificausura_interessi).Value = l_dati_trimestrali_competenze.Item(index_competenze).rettifica_usura_interessi
                .Cells.Item(m_Irettificausura_CMS).Value = l_dati_trimestrali_competenze.Item(index_competenze).rettifica_usura_CMS
                .Cells.Item(m_Irettificausura_spese).Value = l_dati_trimestrali_competenze.Item(index_competenze).rettifica_usura_spese
            End With

            row_index = row_index + 1
            index_competenze = index_competenze + 1
        Next

        ' This second pass runs only when some quarter is flagged. Each run of flagged rows takes
        ' its CMS from the first unflagged row after it and shares that amount out over the run.
        If m_salto_CMS Then

            row_index = 0
            index_competenze = 0
            For Each d As dati_trimestre In m_trimestri
                ' cerca
                With m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index)
                    If String.Compare(CStr(.Cells.Item(m_ICMS).Tag), "salto", True) = 0 Then

                        ' Example: rows A and B are flagged and C is not, C's CMS is 900, and
                        ' Calcola_AccScoperto gives 100, 200 and 300. The first loop sums 600 over
                        ' A..C and sets numero_punti to 3. The second loop gives A 900/600*100 =
                        ' 150, B 300, and C the 450 left over, so the run still totals 900.
                        Dim accumulo_scoperto As Long = 0
                        Dim CMS_accorpato As Long = 0
                        Dim numero_punti As Integer = 0
                        Dim i As Integer = index_competenze
                        ' Walks forward from the flagged row, summing Calcola_AccScoperto of each
                        ' row's granted amount and peak up to and including the first unflagged
                        ' row, whose CMS becomes the amount to spread. If every later row is
                        ' flagged, that amount stays 0.
                        Do While i <= (m_trimestri.Count - 1)
                            numero_punti += 1

                            ' m_ROW_OFFSET + row_index + i - index_competenze is the grid row of
                            ' quarter i, because row_index and index_competenze are equal
                            ' throughout this pass.
                            accumulo_scoperto += Calcola_AccScoperto(CLng(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_Iaccordato).Value) _
                                                                   , CLng(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_Imaxscoperto).Value))

                            If String.Compare(CStr(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Tag), "salto", True) <> 0 Then
                                CMS_accorpato = CLng(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Value)
                                Exit Do
                            End If

                            i += 1
                        Loop

                        ' CMS_avanzato tracks the amount not yet assigned; subtracting each
                        ' rounded share lets the closing row absorb the rounding from CLng.
                        Dim CMS_avanzato As Long = CMS_accorpato
                        i = index_competenze
                        Do While i <= (m_trimestri.Count - 1)

                            ' The closing unflagged row receives the remainder and is coloured
                            ' Coral, while each shared row is coloured Aquamarine.
                            If String.Compare(CStr(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Tag), "salto", True) <> 0 Then
                                m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Value = CMS_avanzato
                                With m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Style
                                    .BackColor = System.Drawing.Color.Coral
                                End With
                                Exit Do
                            End If

                            Dim quota_CMS As Double

                            ' Shares are proportional to each row's Calcola_AccScoperto value.
                            ' When the sum is not positive, the amount is split evenly by
                            ' numero_punti: 900 over 3 points gives 300 per flagged row and 300
                            ' left for the closing row.
                            If accumulo_scoperto > 0 Then
                                quota_CMS = CMS_accorpato / accumulo_scoperto * Calcola_AccScoperto(CLng(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_Iaccordato).Value) _
                                                                                                   , CLng(m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_Imaxscoperto).Value))
                            Else
                                quota_CMS = CMS_accorpato / numero_punti
                            End If

                            m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Value = CLng(quota_CMS)

                            CMS_avanzato -= CLng(quota_CMS)
                            ' Clearing the Tag makes the outer For Each skip this row when it
                            ' reaches it, so each run is redistributed once.
                            m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Tag = ""
                            With m_usura_DataGrid.Rows.Item(m_ROW_OFFSET + row_index + i - index_competenze).Cells.Item(m_ICMS).Style
                                .BackColor = System.Drawing.Color.Aquamarine
                            End With
                            i += 1

                        Loop


                    End If
                End With

                row_index = row_index + 1
                index_competenze = index_competenze + 1
            Next

        End If

        If Not IsNothing(lista_tipo_conto) Then
            If lista_tipo_conto.Count > 0 Then
                lista_tipo_conto.Clear()
            End If
            lista_tipo_conto = Nothing
        End If

        If Not IsNothing(lista_rettifiche) Then
            If lista_rettifiche.Count > 0 Then
                lista_rettifiche.Clear()
            End If
            lista_rettifiche = Nothing
        End If

        ' aggiunge la riga con i totali
        m_usura_DataGrid.Rows.Add()
        ' row_index equals m_trimestri.Count after either loop, so this style and the ReadOnly
        ' flag apply to the row just added.
        Dim stile As New DataGridViewCellStyle
        stile.Font = New Font(m_usura_DataGrid.Font, FontStyle.Bold)

        m_usura_DataGrid.Rows(m_ROW_OFFSET + row_index).DefaultCellStyle = stile

        ' la riga con i totali non è modificabile
        m_usura_DataGrid.Rows(m_ROW_OFFSET + row_index).ReadOnly = True

        ' Aggiorna_Riga runs for each rebuilt row and stops at the first row that is neither euro
        ' nor lire; among these methods, only this call passes True as the second argument.
        For row_index = m_ROW_OFFSET To (m_usura_DataGrid.Rows.Count - 1)
            If Not ((IsRowEuro(row_index)) Or (IsRowLire(row_index))) Then
                Exit For
            End If
            Aggiorna_Riga(row_index, _
                          True, _
                          True, _
                          False, _
                          True)
        Next
        ' Pending window messages are processed before Aggiorna_Totali runs.
        Application.DoEvents()

        Aggiorna_Totali()

        ' riabilita le modifiche alla griglia
        m_OnModifying = saltato_un_aggiornamento
        funzioni_generali.Ripristina_cursore()
    End Sub


    ''' <summary>
    ''' Sets one account type on every currency row and recalculates each row with Aggiorna_Riga. A
    ''' type outside 0..2 returns at once, before the cursor or m_OnModifying is touched.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Conto(ByVal l_tipo_conto As tipo_conto_usura)

        Dim row_index As Integer

        Dim saltato_un_aggiornamento As Boolean

        Dim tipo_minimo As Integer
        Dim tipo_massimo As Integer = 2
        tipo_minimo = 0

        If l_tipo_conto < tipo_minimo Then Exit Sub
        If l_tipo_conto > tipo_massimo Then Exit Sub

        funzioni_generali.Abilita_cursore_attesa()

        saltato_un_aggiornamento = m_OnModifying
        m_OnModifying = True

        row_index = 0
        For row_index = m_ROW_OFFSET To (m_usura_DataGrid.Rows.Count - 1)

            If Not ((IsRowEuro(row_index)) Or (IsRowLire(row_index))) Then
                Exit For
            End If

            With m_usura_DataGrid.Rows.Item(row_index)
                .Cells.Item(m_Itipoconto).Value = l_tipo_conto
            End With

            Aggiorna_Riga(row_index, _
                          False, _
                          True, _
                          False, _
                          True)

        Next

        ' riabilita le modifiche alla griglia
        m_OnModifying = saltato_un_aggiornamento
        funzioni_generali.Ripristina_cursore()
    End Sub
    ''' <summary>
    ''' Works like Aggiorna_Griglia_Conto but for the correction type, with 0..1 as the valid range.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Rettifica_competenze(ByVal l_tipo_rettifica As tipo_rettifica_competenze_usura)

        Dim row_index As Integer

        Dim saltato_un_aggiornamento As Boolean

        Dim tipo_minimo As Integer
        Dim tipo_massimo As Integer = 1
        tipo_minimo = 0

        If l_tipo_rettifica < tipo_minimo Then Exit Sub
        If l_tipo_rettifica > tipo_massimo Then Exit Sub

        funzioni_generali.Abilita_cursore_attesa()

        saltato_un_aggiornamento = m_OnModifying
        m_OnModifying = True

        row_index = 0
        For row_index = m_ROW_OFFSET To (m_usura_DataGrid.Rows.Count - 1)

            If Not ((IsRowEuro(row_index)) Or (IsRowLire(row_index))) Then
                Exit For
            End If

            With m_usura_DataGrid.Rows.Item(row_index)
                .Cells.Item(m_Itiporettifiche).Value = l_tipo_rettifica
            End With

            Aggiorna_Riga(row_index, _
                          False, _
                          True, _
                          False, _
                          True)

        Next

        ' riabilita le modifiche alla griglia
        m_OnModifying = saltato_un_aggiornamento
        funzioni_generali.Ripristina_cursore()
    End Sub


    ''' <summary>
    ''' Rewrites only the numbers and the overdraft peak on the existing rows, leaving granted
    ''' amounts and charges unchanged, then recalculates each row. The row at offset n is matched
    ''' with quarter n and list item n, so the rows must have been built from the same m_trimestri.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Numeri(ByVal l_dati_trimestrali_numeri As List(Of dati_usura))

        Dim row_index As Integer
        Dim index_competenze As Integer

        Dim saltato_un_aggiornamento As Boolean

        funzioni_generali.Abilita_cursore_attesa()

        saltato_un_aggiornamento = m_OnModifying
        m_OnModifying = True

        Dim d As dati_trimestre

        row_index = 0
        index_competenze = 0
        For row_index = m_ROW_OFFSET To (m_usura_DataGrid.Rows.Count - 1)

            If Not ((IsRowEuro(row_index)) Or (IsRowLire(row_index))) Then
                Exit For
            End If

            With m_usura_DataGrid.Rows.Item(row_index)

                ' The currency used for scaling comes from the quarter, not from the row's
                ' currency cell.
                d = m_trimestri.Item(index_competenze)
                If d.tipo_valuta = VALUTA_LIRE Then

                    .Cells.Item(m_Inumeri).Value = l_dati_trimestrali_numeri.Item(index_competenze).numeri_debitori / 1000
                Else
                    .Cells.Item(m_Inumeri).Value = l_dati_trimestrali_numeri.Item(index_competenze).numeri_debitori / 1
                End If

                .Cells.Item(m_Imaxscoperto).Value = l_dati_trimestrali_numeri.Item(index_competenze).massimo_scoperto
            End With

            Aggiorna_Riga(row_index, _
                          False, _
                          True, _
                          False, _
                          True)

            index_competenze = index_competenze + 1
        Next

        ' riabilita le modifiche alla griglia
        m_OnModifying = saltato_un_aggiornamento
        funzioni_generali.Ripristina_cursore()
    End Sub

End Class
