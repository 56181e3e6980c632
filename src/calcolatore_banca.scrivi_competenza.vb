' Renders into the calculator's data grid the breakdown of one accrued charge for a quarter: debit
' interest, credit interest or the commission base, chosen by tipo_competenza. It picks the
' matching rate rows, detail records and capitalisation list from the competence record. It then
' emits rows through Aggiungi_riga and Scrivi_cella, which write at the shared cursors m_row_index
' and m_col_index, so each cell lands right after the previous one and the call order fixes the
' column layout. When m_calcola_extra is set, debit and CMS figures are shown twice, within and
' beyond the credit line. In summary mode it also adds bank adjustments, the amount due, taxes on
' credit interest and the payment or reversal date.
Imports AlvaVik.Cliente
Imports System.Math
Imports AlvaVik.ContoCorrente

Partial Public Class calcolatore_banca
    Implements IDisposable


    ''' <summary>
    ''' Writes one competence section; competenza may be Nothing, which yields a single placeholder
    ''' row. IsRiepilogo switches on the summary rows. dettaglio_creditori, when given, must hold a
    ''' dati_creditori; it is read only for positive credit interest in summary mode.
    ''' </summary>
    Private Sub scrivi_competenza(ByVal competenza As dati_competenze, _
                                  ByVal l_tipo As tipo_competenza, _
                                  ByVal l_trimestre As dati_trimestre, _
                                  Optional ByVal IsRiepilogo As Boolean = False, _
                                  Optional ByVal dettaglio_creditori As Object = Nothing)

        ' Label infix for the main figures. It stays a single space, giving "Numeri orfani non
        ' liquidati", unless the extra calculation turns it into " (intra) ".
        Dim ml_spazio1 As String = " "
        ' Label infix used for the figures beyond the credit line.
        Dim ml_spazio2 As String = " (extra) "

        Dim pl_intra_fido As Boolean
        Dim pl_dettagli_interesse_precedente As dettagli_competenze
        Dim pl_dettagli_interesse_precedente_extra As dettagli_competenze
        Dim pl_interessi As List(Of riga_valori_competenza)
        Dim pl_data_pagamento As Date
        Dim array_tipo_competenza As Array
        ' Bank adjustments start from zero, so a quarter without adjustment entries shows 0 on the
        ' adjustment row.
        Dim Rettifica_interessi As Double = 0.0#
        Dim Rettifica_CMS As Double = 0.0#
        ' Sum of the numeri column of the rate rows, printed on the Totali row.
        Dim totale_numeri As Double
        ' Amount due for the quarter: it starts as interessi_competenza and, in summary mode,
        ' gains the extra part and the bank adjustment.
        Dim commissioni_dovute As Double

        Dim formattazione_grassetto As New DataGridViewCellStyle

        ' Bold copy of the grid font, applied as the row default style on the summary rows.
        formattazione_grassetto.Font = New Font(Me.m_DataGrid.Font, FontStyle.Bold)

        ' Credit interest is excluded from the split. The extra detail record, which is Nothing
        ' for credit, is only read where this flag is true.
        pl_intra_fido = Me.m_calcola_extra And (l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.CMS)
        ' Only the number of enum values is used; it sets where the adjustment scan starts.
        array_tipo_competenza = System.Enum.GetValues(GetType(tipo_competenza))

        ' With the extra calculation on, main-figure labels are tagged as within the credit line.
        If Me.m_calcola_extra Then ml_spazio1 = " (intra) "

        'verifica se è presente la competenza cercata
        If IsNothing(competenza) Then
            ' Placeholder row with the message in the third column when no competence record
            ' exists.
            Aggiungi_riga()
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If

        '********************************************
        'cerca rettifiche banca per questa competenza
        '********************************************

        For pp As Integer = array_tipo_competenza.GetUpperBound(0) + 1 To l_trimestre.lista_competenze_cartacee.Count - 1

            ' The scan starts at the index equal to the number of tipo_competenza values, skipping
            ' the leading entries of lista_competenze_cartacee. Each adjustment adds dare minus
            ' avere; for example, entries of dare 10 and avere 4 yield 6. Entries with other
            ' descriptions are ignored.
            If l_trimestre.lista_competenze_cartacee(pp).descrizione = tipo_operazione.rettifica_interessi_banca Then
                Rettifica_interessi += l_trimestre.lista_competenze_cartacee(pp).dare - l_trimestre.lista_competenze_cartacee(pp).avere
            ElseIf l_trimestre.lista_competenze_cartacee(pp).descrizione = tipo_operazione.rettifica_CMS_banca Then
                Rettifica_CMS += l_trimestre.lista_competenze_cartacee(pp).dare - l_trimestre.lista_competenze_cartacee(pp).avere

            End If

        Next pp

        totale_numeri = 0.0#

        'crea stringa comune di intestazione
        'es: interesse debitore T1.1999 (Euribor 1 mese %)

        If l_tipo = tipo_competenza.tasso_debito Then
            ' Debit interest has both a main and an extra-fido detail record.
            pl_interessi = competenza.interessi_debitori
            pl_dettagli_interesse_precedente = competenza.dettagli_debitori
            pl_dettagli_interesse_precedente_extra = competenza.dettagli_debitori_extra

            ' The capitalisation table is indexed by year minus ANNO_OFFSET and by quarter counted
            ' from zero, so quarter 1 maps to column 0. The payment date is the valuta of the
            ' first capitalisation, or the computed end of the capitalisation period when the cell
            ' is Nothing or empty.
            If Not IsNothing(Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) _
                AndAlso Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then

                pl_data_pagamento = Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta

            Else
                pl_data_pagamento = data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)

            End If

        ElseIf l_tipo = tipo_competenza.tasso_credito Then
            pl_interessi = competenza.interessi_creditori
            pl_dettagli_interesse_precedente = competenza.dettagli_creditori
            ' Credit interest has no extra detail record. pl_intra_fido is false for this type, so
            ' the record is never dereferenced.
            pl_dettagli_interesse_precedente_extra = Nothing

            If Not IsNothing(Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) _
                       AndAlso Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then

                pl_data_pagamento = Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta

            Else
                pl_data_pagamento = data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)

            End If

        Else
            ' Any type other than debit or credit interest takes the CMS record and the CMS
            ' capitalisation table.
            pl_interessi = competenza.CMS
            pl_dettagli_interesse_precedente = competenza.dettagli_CMS
            pl_dettagli_interesse_precedente_extra = competenza.dettagli_CMS_extra

            If Not IsNothing(Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) _
                                AndAlso Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then

                pl_data_pagamento = Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta

            Else
                pl_data_pagamento = data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)

            End If

        End If

        'verifica se esistono interessi da scrivere
        '******************************************
        If IsNothing(pl_interessi) Then

            ' non sono presenti capitalizzazioni
            ' allora è orfano
            ' ****************************************

            If pl_dettagli_interesse_precedente.numeri_orfani <> 0 _
                Or (pl_intra_fido AndAlso pl_dettagli_interesse_precedente_extra.numeri_orfani <> 0) Then
                'orfani
                Aggiungi_riga()
                ' Reached when the competence has no rate rows, so orphan numbers (accrued but not
                ' yet liquidated) are listed instead of a table. Debit and credit show numbers,
                ' with a "/1000" note for lira; CMS shows a currency base.
                Scrivi_cella("")
                If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
                    If Me.m_tipo_valuta = tipo_valuta.lira Then
                        Scrivi_cella("Numeri orfani" & ml_spazio1 & "non liquidati (/1000)", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("Numeri orfani" & ml_spazio1 & "non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    End If
                    Scrivi_cella(pl_dettagli_interesse_precedente.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("Base calcolo orfana" & ml_spazio1 & "non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(pl_dettagli_interesse_precedente.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                'intra-fido
                If pl_intra_fido Then

                    ' Second orphan row for the part beyond the credit line. The check above also
                    ' fires when only this part is non-zero, and in that case the main row prints
                    ' zero.
                    Aggiungi_riga()
                    Scrivi_cella("")
                    If l_tipo = tipo_competenza.tasso_debito Then
                        If Me.m_tipo_valuta = tipo_valuta.lira Then
                            Scrivi_cella("Numeri orfani" & ml_spazio2 & "non liquidati (/1000)", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        Else
                            Scrivi_cella("Numeri orfani" & ml_spazio2 & "non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        End If
                        Scrivi_cella(pl_dettagli_interesse_precedente_extra.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)

                    Else
                        Scrivi_cella("Base calcolo orfana" & ml_spazio2 & "non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(pl_dettagli_interesse_precedente_extra.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If

                End If

            Else
                'non ci sono orfani e non ci sono nemmeno capitalizzazioni
                '*********************************************************
                'scrive una riga vuota
                Aggiungi_riga()
                ' With neither rows nor orphans, the same placeholder row is written as for a
                ' missing record.
                Scrivi_cella("")
                Scrivi_cella("")
                Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)

            End If

            ' Without rate rows, no header, totals or liquidation rows are written.
            Exit Sub
        End If

        'scrive intestazione
        '*******************
        If l_tipo = tipo_competenza.tasso_debito Then
            ' Column headers depend on the type and, for interest, on the display currency.
            Scrivi_intestazione_debitori(Me.m_tipo_valuta)

        ElseIf l_tipo = tipo_competenza.tasso_credito Then
            Scrivi_intestazione_creditori(Me.m_tipo_valuta)
        Else
            Scrivi_intestazione_CMS()
        End If

        ' One grid row is written per rate row: decorrenza, rate, numeri (a currency base for
        ' CMS), interest and limit, in that column order.
        For Each riga As riga_valori_competenza In pl_interessi
            Aggiungi_riga()
            Scrivi_cella(riga.decorrenza, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(riga.parametro, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)

            If l_tipo = tipo_competenza.CMS Then
                Scrivi_cella(riga.numeri, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(riga.numeri, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
            End If
            totale_numeri += riga.numeri

            Scrivi_cella(riga.interessi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            If Me.m_calcola_extra AndAlso riga_valori_competenza.IsLimiteFido(riga) Then
                Scrivi_cella(riga.limite, tipo_formato.limite, DataGridViewContentAlignment.MiddleRight)
                Dim base_limite_fido As String
                ' Scrivi_cella advances the column cursor, so stepping it back by one makes the
                ' next write overwrite the limit cell just written. Its formatted text is written
                ' again as text with " (limite fido)" appended.
                Me.m_col_index -= 1
                base_limite_fido = m_DataGrid.Rows(Me.m_row_index).Cells(Me.m_col_index).FormattedValue
                base_limite_fido = base_limite_fido & " (limite fido)"
                Scrivi_cella(base_limite_fido, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            Else
                Scrivi_cella(riga.limite, tipo_formato.limite, DataGridViewContentAlignment.MiddleRight)

            End If

        Next

        'scrive totali
        Aggiungi_riga()
        ' On the totals row, numeri are summed from the rows above, while the interest total is
        ' read from the detail record rather than recomputed from the rows.
        Scrivi_cella("")
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        If l_tipo = tipo_competenza.CMS Then
            Scrivi_cella(totale_numeri, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(totale_numeri, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella(pl_dettagli_interesse_precedente.interessi_totali, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        'intra-fido
        If pl_intra_fido Then

            ' With the split, the main total is tagged in the next column and the extra total goes
            ' on its own row under the interest column.
            Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella(pl_dettagli_interesse_precedente_extra.interessi_totali, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        End If

        'verifica la presenza di orfani
        '******************************

        If pl_dettagli_interesse_precedente.numeri_orfani <> 0 _
            Or (pl_intra_fido AndAlso pl_dettagli_interesse_precedente_extra.numeri_orfani <> 0) Then
            ' Orphan numbers can coexist with rate rows. These labels omit the intra/extra infix
            ' and rely on column tags instead.
            Aggiungi_riga()
            Scrivi_cella("")
            If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
                Scrivi_cella("Numeri orfani non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(pl_dettagli_interesse_precedente.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella("Base calcolo orfana non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(pl_dettagli_interesse_precedente.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If

            'intra-fido
            '**********

            If pl_intra_fido Then
                ' A blank cell, then the tag, so "(intra fido)" sits two columns to the right of
                ' the orphan value, matching the extra row below.
                Scrivi_cella("")
                Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                Aggiungi_riga()
                Scrivi_cella("")
                Scrivi_cella("")
                If l_tipo = tipo_competenza.tasso_debito Then
                    Scrivi_cella(pl_dettagli_interesse_precedente_extra.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(pl_dettagli_interesse_precedente_extra.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)

                End If

                Scrivi_cella("")
                Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

            End If
        End If

        'scrive interessi già liquidati
        '******************************

        Aggiungi_riga()
        ' Interest or commissions already liquidated, taken from the detail record; the extra
        ' amount follows on its own row when split.
        Scrivi_cella("")
        Scrivi_cella("")
        If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
            Scrivi_cella("Interessi già liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella("Commissioni già liquidate", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella(pl_dettagli_interesse_precedente.interessi_precedenti_liquidati, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        'intra-fido
        If pl_intra_fido Then

            Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella("")
            Scrivi_cella(pl_dettagli_interesse_precedente_extra.interessi_precedenti_liquidati, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

        End If


        'scrive interessi di competenza
        '******************************
        commissioni_dovute = pl_dettagli_interesse_precedente.interessi_competenza

        ' Summary mode only. With the split, the extra competence is added to the amount due
        ' before any adjustment.
        If IsRiepilogo Then
            'sommare gli interessi extra se si usa il calcolo extra
            If pl_intra_fido Then commissioni_dovute = commissioni_dovute + pl_dettagli_interesse_precedente_extra.interessi_competenza

            ' Debit and CMS get a bold subtotal and the bank adjustment. Credit interest goes
            ' straight to the final total without adjustment.
            If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.CMS Then
                'linea di separazione
                Aggiungi_riga()

                Scrivi_cella("")
                Scrivi_cella("")
                Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto

                If l_tipo = tipo_competenza.tasso_debito Then
                    Scrivi_cella("Totale interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella("Totale CMS", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                End If

                ' Main competence amount, tagged as intra when the split applies.
                Scrivi_cella(pl_dettagli_interesse_precedente.interessi_competenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                'intra-fido
                If pl_intra_fido Then

                    ' Copies the previous row's bold style so that every row of the split subtotal
                    ' stays bold.
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = Me.m_DataGrid.Rows(m_row_index - 1).DefaultCellStyle
                    Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)

                    Aggiungi_riga()
                    Scrivi_cella("")
                    Scrivi_cella("")
                    Scrivi_cella("")
                    If IsRiepilogo Then Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = Me.m_DataGrid.Rows(m_row_index - 1).DefaultCellStyle
                    Scrivi_cella(pl_dettagli_interesse_precedente_extra.interessi_competenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                    Aggiungi_riga()
                    Scrivi_cella("")
                    Scrivi_cella("")
                    Scrivi_cella("")
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = Me.m_DataGrid.Rows(m_row_index - 1).DefaultCellStyle
                    ' Third row of the split: intra plus extra, the same sum already added to
                    ' commissioni_dovute.
                    Scrivi_cella(pl_dettagli_interesse_precedente.interessi_competenza + pl_dettagli_interesse_precedente_extra.interessi_competenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                End If

                ' Bank adjustment row; its value is added to the amount due. For example, intra
                ' 100, extra 20 and an adjustment of -5 give 115.
                Aggiungi_riga()
                Scrivi_cella("")
                Scrivi_cella("")
                Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
                If l_tipo = tipo_competenza.tasso_debito Then
                    Scrivi_cella("Rettifiche interessi banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(Rettifica_interessi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    commissioni_dovute += Rettifica_interessi
                Else
                    Scrivi_cella("Rettifiche CMS banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(Rettifica_CMS, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    commissioni_dovute += Rettifica_CMS

                End If

            End If

        End If

        ' Final total row, written in every mode.
        Aggiungi_riga()
        Scrivi_cella("")
        Scrivi_cella("")

        ' Bold in summary mode, except for positive credit interest, whose net figures follow
        ' below in bold.
        If IsRiepilogo AndAlso Not (l_tipo = tipo_competenza.tasso_credito And commissioni_dovute > 0.0#) Then Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
        If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
            Scrivi_cella("Totale interessi di competenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella("Totale CMS di competenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        ' Outside summary mode this equals interessi_competenza of the main detail record alone.
        Scrivi_cella(commissioni_dovute, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        'scrive pagamento
        '*****************

        If IsRiepilogo Then
            ' For positive credit interest, gross interest, tax and net are shown. They are read
            ' from dettaglio_creditori or, when none is passed, from the local la_def_creditori.
            If l_tipo = tipo_competenza.tasso_credito And commissioni_dovute > 0.0# Then
                Dim la_def_creditori As dati_creditori

                With If(dettaglio_creditori Is Nothing, la_def_creditori, CType(dettaglio_creditori, dati_creditori))
                    ' The amounts are held in Long locals and passed to Converti_Euro2Lira when
                    ' the display currency is lira.
                    Dim interessi_lordi As Long = .interessi_lordi
                    Dim ritenuta_fiscale As Long = .ritenuta_fiscale

                    If Me.m_tipo_valuta = tipo_valuta.lira Then
                        riga_valori_competenza.Converti_Euro2Lira(interessi_lordi)
                        riga_valori_competenza.Converti_Euro2Lira(ritenuta_fiscale)
                    End If

                    ' Two new rows are added; the first stays empty as a separator.
                    Aggiungi_riga()
                    Aggiungi_riga()
                    'linea di separazione

                    Scrivi_cella("")
                    Scrivi_cella("")
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
                    Scrivi_cella("Interessi lordi", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(interessi_lordi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    Aggiungi_riga()
                    Scrivi_cella("")
                    Scrivi_cella("")
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
                    ' The tax date is formatted with the short date pattern of DTFI, next to the
                    ' tax withheld.
                    Scrivi_cella("Imposte al " & .data_aliquota.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(ritenuta_fiscale, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                    ' The rate is shown as a percentage with three decimals, grouped digits and a
                    ' leading zero; for example, an aliquota of 0.26 prints as 26 with three
                    ' decimal places.
                    Scrivi_cella("Aliquota fiscale " & FormatNumber(.aliquota_fiscale * 100, 3, TriState.True, TriState.False, TriState.True) & "%", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                    Aggiungi_riga()
                    Scrivi_cella("")
                    Scrivi_cella("")
                    Me.m_DataGrid.Rows(Me.m_row_index).DefaultCellStyle = formattazione_grassetto
                    Scrivi_cella("Totale interessi netti", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    ' Net interest is the amount due times one minus the tax rate; for example,
                    ' 200 at a rate of 0.26 gives 148. It is computed from commissioni_dovute, not
                    ' from interessi_lordi minus ritenuta_fiscale.
                    Scrivi_cella(commissioni_dovute * (1.0# - .aliquota_fiscale), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("Pagamento il " & pl_data_pagamento.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                End With
            ElseIf l_tipo <> tipo_competenza.tasso_credito And commissioni_dovute > 0.0# Then
                ' For debit interest or CMS with a positive amount, the payment date goes in the
                ' next cell of the final total row.
                Scrivi_cella("Pagamento il " & pl_data_pagamento.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf commissioni_dovute < 0.0# Then
                ' A negative amount of any type shows a reversal date instead; a zero amount shows
                ' no date.
                Scrivi_cella("Storno il " & pl_data_pagamento.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

            End If
        End If
    End Sub

End Class
