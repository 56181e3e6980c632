' Renders one accrual period's debit interest, credit interest or CMS into m_DataGrid, row by row,
' through Aggiungi_riga and Scrivi_cella, which move the shared cursor m_row_index and
' m_col_index. scrivi_competenza first picks that type's rate rows, within-limit details,
' over-limit details and payment date. It then writes a header, one row per rate, totals, orphan
' numbers, amounts already liquidated and the accrued total. When m_calcola_extra splits debit and
' CMS figures at the credit limit, each figure gets a second row tagged extra fido. In summary
' mode it adds the capitalised amount with a payment or reversal date and, for positive credit
' interest, gross, withholding and net rows.
Imports AlvaVik.CG_Cache


Partial Public Class ricalcolatore
    Implements System.IDisposable

#Region " Codice di rendering della dataGridView"

    ''' <summary>
    ''' Every path ends in Exit Sub or at the end of the method, so a call writes exactly one of
    ''' three things. These are the bank-figures summary for credit interest, a placeholder or
    ''' orphan-number block when there are no rate rows, or the full table. In the full table the
    ''' columns are date, rate, numbers, interest and limit, and the labels (intra fido) and (extra
    ''' fido) go in the fifth column. l_dettaglio_creditori is an Object so it can be omitted; when
    ''' given, CType requires it to be a dati_creditori.
    ''' </summary>
    Private Sub scrivi_competenza(ByVal competenza As dati_competenze, ByVal l_tipo As tipo_competenza, Optional ByVal IsRiepilogo As Boolean = False, Optional ByVal l_dettaglio_creditori As Object = Nothing)

        ' Caption fragments for orphan-number rows: a bare space when there is no split, and
        ' "(extra)" for the over-limit part.
        Const l_testo_intra As String = " "
        Const l_testo_extra As String = " (extra) "

        ' Only debit interest and CMS are split into intra and extra fido; credit interest never
        ' is. That is why its l_interessi_extra can be Nothing without ever being read.
        Dim l_is_fido As Boolean = Me.m_calcola_extra And (l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.CMS)

        Dim l_dettaglio_creditori2 As dati_creditori
        ' -1 marks that no creditor detail was passed. The summary branch below needs a rate of
        ' zero or more, so without the argument it is skipped.
        l_dettaglio_creditori2.aliquota_fiscale = -1

        ' Replaces the whole value, including the -1 rate, with the caller's creditor detail.
        If Not IsNothing(l_dettaglio_creditori) Then l_dettaglio_creditori2 = CType(l_dettaglio_creditori, dati_creditori)

        Dim l_valori As List(Of riga_valori_competenza)
        Dim l_interessi As dettagli_competenze
        Dim l_interessi_extra As dettagli_competenze
        ' Date shown next to the summary amount as payment or reversal date.
        Dim l_valuta As Date

        ' scrive l'intestazione
        ' con questo stile suppongo di avere una riga in grassetto.
        Dim l_style As New DataGridViewCellStyle()
        ' Bold copy of the grid font, applied to whole rows through DefaultCellStyle to highlight
        ' final amounts.
        l_style.Font = New Font(Me.m_DataGrid.Font, FontStyle.Bold)
        Dim l_testo_intra_fido As String = l_testo_intra
        ' With the split active, within-limit orphan captions say (intra) so they can be told
        ' apart from the extra row that follows.
        If Me.m_calcola_extra Then
            l_testo_intra_fido = " (intra) "
        End If

        ' Summary of credit interest that the bank computed (any mode other than ricalcolati). It
        ' shows the bank's gross, withholding and net from the creditor detail instead of the
        ' recalculated table, then stops.
        If IsRiepilogo AndAlso l_tipo = tipo_competenza.tasso_credito AndAlso Me.m_parametri.calcolo_creditori <> tipo_calcolo_creditori.ricalcolati AndAlso l_dettaglio_creditori2.aliquota_fiscale >= 0 Then
            Dim l_lordi As Long = l_dettaglio_creditori2.interessi_lordi
            Dim l_ritenuta As Long = l_dettaglio_creditori2.ritenuta_fiscale
            ' In lire mode both euro amounts are converted before display.
            If Me.m_tipo_valuta = VALUTA_LIRE Then
                riga_valori_competenza.Converti_Euro2Lira(l_lordi)
                riga_valori_competenza.Converti_Euro2Lira(l_ritenuta)

            End If

            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            ' The style is set on the row, so it bolds every cell of the row whatever the order of
            ' writing.
            Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
            Scrivi_cella("Interessi lordi", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(l_lordi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' A negative gross is a reversal: only the gross row and the capitalisation date
            ' appear, with no tax or net rows.
            If l_lordi < 0 Then
                Scrivi_cella("Storno il " + l_dettaglio_creditori2.data_capital.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Exit Sub
            End If

            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
            Scrivi_cella("Imposte al " + l_dettaglio_creditori2.data_aliquota.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella(l_ritenuta, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' aliquota_fiscale is a fraction, shown times 100 with three decimals, a leading zero,
            ' no parentheses for negatives and digit grouping. For example, 0.26 shows as 26.000%
            ' with the culture's separators.
            Scrivi_cella("Aliquota fiscale " + FormatNumber(l_dettaglio_creditori2.aliquota_fiscale * 100, 3, Microsoft.VisualBasic.TriState.True, TriState.False, TriState.True) + "%", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)


            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
            Scrivi_cella("Totale interessi netti", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ' Net is gross times (1 − rate): a gross of 1000 at a rate of 0.26 shows 740.
            Scrivi_cella((l_lordi * (1 - l_dettaglio_creditori2.aliquota_fiscale)), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

            Scrivi_cella("Pagamento il " + l_dettaglio_creditori2.data_capital.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Exit Sub
        End If

        ' With no accrual at all, a single centred placeholder is written in the third column.
        If IsNothing(competenza) Then
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            Exit Sub
        End If

        ' Running sum of the numbers column, shown on the Totali row.
        Dim l_totale_capitale As Double = 0

        ' Each type has its own rate rows, within-limit details and over-limit details. Credit
        ' interest has no over-limit part.
        If l_tipo = tipo_competenza.tasso_debito Then
            l_valori = competenza.interessi_debitori
            l_interessi = competenza.dettagli_debitori
            l_interessi_extra = competenza.dettagli_debitori_extra
            ' Capitalisation lists are indexed by year minus ANNO_OFFSET and by quarter minus one,
            ' since quarters are 1-based. The value date of the quarter's first capitalisation
            ' becomes the date shown. With no capitalisation recorded, the computed end of the
            ' capitalisation period is used instead.
            If Not IsNothing(Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) AndAlso Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then
                l_valuta = Me.m_capitalizzazioni_debitori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta
            Else
                l_valuta = calcolatore_banca.data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)
            End If
        ElseIf l_tipo = tipo_competenza.tasso_credito Then
            l_valori = competenza.interessi_creditori
            l_interessi = competenza.dettagli_creditori
            l_interessi_extra = Nothing
            If Not IsNothing(Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) AndAlso Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then
                l_valuta = Me.m_capitalizzazioni_creditori(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta
            Else
                l_valuta = calcolatore_banca.data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)
            End If
        Else
            l_valori = competenza.cms
            l_interessi = competenza.dettagli_cms
            l_interessi_extra = competenza.dettagli_cms_extra
            If Not IsNothing(Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)) AndAlso Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1).Count > 0 Then
                l_valuta = Me.m_capitalizzazioni_CMS(competenza.anno_capital - ANNO_OFFSET, competenza.quarto_capital - 1)(0).valuta
            Else
                l_valuta = calcolatore_banca.data_fine_capitalizzazione(competenza.anno_capital, competenza.quarto_capital)
            End If

        End If

        ' No rate rows means no headers or totals. The block either reports leftover orphan
        ' numbers or explains why there is nothing, then stops.
        If IsNothing(l_valori) Then

            ' AndAlso keeps the over-limit details from being read unless the split is active.
            If l_interessi.numeri_orfani <> 0 Or (l_is_fido AndAlso l_interessi_extra.numeri_orfani <> 0) Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
                    ' In lire the caption states that the numbers are divided by 1000.
                    If Me.m_tipo_valuta = VALUTA_LIRE Then
                        Scrivi_cella("Numeri orfani" + l_testo_intra_fido + "non liquidati (/" + 1000.ToString() + ")", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("Numeri orfani" + l_testo_intra_fido + "non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    End If
                    Scrivi_cella(l_interessi.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                Else
                    ' For CMS the orphan figure is a calculation base in currency rather than
                    ' interest numbers, hence the different caption and format.
                    Scrivi_cella("Base calcolo orfana" + l_testo_intra_fido + "non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella(l_interessi.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If
                ' Over-limit orphans get their own row. Only debit interest or CMS can reach this
                ' point, so the Else branch here is CMS.
                If l_is_fido Then
                    Aggiungi_riga()
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    If l_tipo = tipo_competenza.tasso_debito Then
                        If Me.m_tipo_valuta = VALUTA_LIRE Then
                            Scrivi_cella("Numeri orfani" + l_testo_extra + "non liquidati (/" + 1000.ToString() + ")", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        Else
                            Scrivi_cella("Numeri orfani" + l_testo_extra + "non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        End If
                        Scrivi_cella(l_interessi_extra.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("Base calcolo orfana" + l_testo_extra + "non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                        Scrivi_cella(l_interessi_extra.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                    End If
                End If


            Else
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                ' Credit interest left to the bank gets an explanation instead of the placeholder.
                ' A creditor mode other than the two named leaves the third cell empty.
                If l_tipo <> tipo_competenza.tasso_credito Or Me.m_parametri.calcolo_creditori = tipo_calcolo_creditori.ricalcolati Then
                    Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                Else
                    If Me.m_parametri.calcolo_creditori = tipo_calcolo_creditori.banca_ricapitalizzati Then
                        Scrivi_cella("Interessi bancari ricapitalizzati", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                    ElseIf Me.m_parametri.calcolo_creditori = tipo_calcolo_creditori.banca_mantenuti Then
                        Scrivi_cella("Interessi mantenuti nel conto banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
                    End If
                End If
            End If
            Exit Sub
        End If
        ' Headers depend on the type; debit and credit headers also depend on the currency in use.
        If l_tipo = tipo_competenza.tasso_debito Then
            scrivi_intestazione_debitori(Me.m_tipo_valuta)
        ElseIf l_tipo = tipo_competenza.tasso_credito Then
            scrivi_intestazione_creditori(Me.m_tipo_valuta)
        Else
            scrivi_intestazione_CMS()
        End If
        ' One grid row per rate period, in the list's order.
        For Each l_interesse As riga_valori_competenza In l_valori
            Aggiungi_riga()


            Scrivi_cella(l_interesse.decorrenza, tipo_formato.data, DataGridViewContentAlignment.MiddleRight)

            Scrivi_cella(l_interesse.parametro, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)

            ' CMS numbers are currency amounts; interest numbers use the numbers format.
            If l_tipo = tipo_competenza.CMS Then
                Scrivi_cella(l_interesse.numeri, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(l_interesse.numeri, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
            End If


            l_totale_capitale += l_interesse.numeri
            Scrivi_cella(l_interesse.interessi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            ' Rows flagged as hitting the credit limit get a (limite fido) suffix on their limit
            ' cell.
            If Me.m_calcola_extra AndAlso riga_valori_competenza.IsLimiteFido(l_interesse) Then
                Scrivi_cella(l_interesse.limite, tipo_formato.limite, DataGridViewContentAlignment.MiddleRight)

                ' Stepping the column index back targets the limit cell just written. Its
                ' formatted text is read and written again with the suffix, so that cell is reused
                ' instead of a new one being added.
                Me.m_col_index -= 1
                Dim l_testo As String
                l_testo = CStr(Me.m_DataGrid.Rows(m_row_index).Cells(m_col_index).FormattedValue)
                l_testo &= " (limite fido)"
                Scrivi_cella(l_testo, tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella(l_interesse.limite, tipo_formato.limite, DataGridViewContentAlignment.MiddleRight)
            End If
        Next
        ' On the totals row, the interest total comes from the detail record, not from summing the
        ' rows shown.
        Aggiungi_riga()


        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        If l_tipo = tipo_competenza.CMS Then
            Scrivi_cella(l_totale_capitale, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(l_totale_capitale, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
        End If


        Scrivi_cella(l_interessi.interessi_totali, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        ' The within-limit total is tagged in the fifth column. The over-limit total follows on
        ' its own row, under the interest column after three empty cells.
        If l_is_fido Then
            Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(l_interessi_extra.interessi_totali, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        End If


        ' Unlike the no-rows case, these captions carry no lire or intra/extra wording; the
        ' fifth-column labels mark the split instead.
        If l_interessi.numeri_orfani <> 0 Or (l_is_fido AndAlso l_interessi_extra.numeri_orfani <> 0) Then
            Aggiungi_riga()

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
                Scrivi_cella("Numeri orfani non liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_interessi.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
            Else
                Scrivi_cella("Base calcolo orfana non liquidata", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_interessi.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
            End If
            ' An empty limit cell puts (intra fido) in the fifth column. The over-limit orphans
            ' then sit in the numbers column of the next row.
            If l_is_fido Then
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                If l_tipo = tipo_competenza.tasso_debito Then
                    Scrivi_cella(l_interessi_extra.numeri_orfani, tipo_formato.numeri, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(l_interessi_extra.numeri_orfani, tipo_formato.valuta, DataGridViewContentAlignment.MiddleRight)
                End If

                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            End If
        End If


        ' Se siamo in "con fido", scrivo due colonne: una relativa al fido ed una relativa ad extra fido.

        Aggiungi_riga()


        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        ' Amounts liquidated in earlier periods, worded as interest or as commissions by type.
        If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
            Scrivi_cella("Interessi già liquidati", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella("Commissioni già liquidate", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella(l_interessi.interessi_precedenti_liquidati, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        If l_is_fido Then
            Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)

            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(l_interessi_extra.interessi_precedenti_liquidati, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        End If

        Aggiungi_riga()
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        ' In summary mode the capitalised amount is the within-limit plus the over-limit accrual.
        ' For example, 120.50 + 30.00 = 150.50.
        Dim l_capitalizza As Double = 0
        If IsRiepilogo Then
            l_capitalizza = l_interessi.interessi_competenza
            If l_is_fido Then l_capitalizza += l_interessi_extra.interessi_competenza
            ' Positive credit interest is left plain here, because the bold gross, tax and net
            ' rows below carry the emphasis.
            If Not (l_tipo = tipo_competenza.tasso_credito And l_capitalizza > 0) Then
                Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
            End If
        End If


        If l_tipo = tipo_competenza.tasso_debito Or l_tipo = tipo_competenza.tasso_credito Then
            Scrivi_cella("Totale interessi di competenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella("Totale CMS di competenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        Scrivi_cella(l_interessi.interessi_competenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        If l_is_fido Then
            Scrivi_cella("(intra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            ' The over-limit row copies the style chosen for the row above, so both parts are bold
            ' or plain together.
            If IsRiepilogo Then Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = Me.m_DataGrid.Rows(m_row_index - 1).DefaultCellStyle
            Scrivi_cella(l_interessi_extra.interessi_competenza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("(extra fido)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        End If



        ' With the split, one more row shows the combined capitalised amount under the interest
        ' column. The date note below then goes in the fifth column of whichever row was written
        ' last.
        If IsRiepilogo Then
            If l_is_fido Then
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle =
                    Me.m_DataGrid.Rows(m_row_index - 1).DefaultCellStyle
                Scrivi_cella(l_capitalizza, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            End If
            ' Positive credit interest adds a spacer row, then gross and tax from the creditor
            ' detail, then net computed from the recalculated accrual rather than from the bank's
            ' gross.
            If l_tipo = tipo_competenza.tasso_credito And l_capitalizza > 0 Then
                Dim l_lordi As Long = l_dettaglio_creditori2.interessi_lordi
                Dim l_ritenuta As Long = l_dettaglio_creditori2.ritenuta_fiscale
                If Me.m_tipo_valuta = VALUTA_LIRE Then
                    riga_valori_competenza.Converti_Euro2Lira(l_lordi)
                    riga_valori_competenza.Converti_Euro2Lira(l_ritenuta)

                End If

                ' The first of these two new rows stays empty as a separator.
                Aggiungi_riga()
                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Interessi lordi", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                Scrivi_cella(l_lordi, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Imposte al " + l_dettaglio_creditori2.data_aliquota.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella(l_ritenuta, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella("Aliquota fiscale " + FormatNumber(l_dettaglio_creditori2.aliquota_fiscale * 100, 3, Microsoft.VisualBasic.TriState.True, TriState.False, TriState.True) + "%", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                Aggiungi_riga()
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                Me.m_DataGrid.Rows(m_row_index).DefaultCellStyle = l_style
                Scrivi_cella("Totale interessi netti", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)

                ' Net is accrued times (1 − rate). The date is the quarter's value date found
                ' earlier, not the detail's capitalisation date.
                Scrivi_cella((l_interessi.interessi_competenza * (1 - l_dettaglio_creditori2.aliquota_fiscale)), tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Scrivi_cella("Pagamento il " + l_valuta.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf l_tipo <> tipo_competenza.tasso_credito And l_capitalizza > 0 Then
                ' Positive debit interest or CMS gets the payment date in the next cell of the row
                ' just written.
                Scrivi_cella("Pagamento il " + l_valuta.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf l_capitalizza < 0 Then
                Scrivi_cella("Storno il " + l_valuta.ToString(DTFI.ShortDatePattern), tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If

        End If

    End Sub

#End Region


End Class
