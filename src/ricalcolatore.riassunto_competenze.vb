' Builds a summary in m_DataGrid for one quarter, comparing the charges recorded on paper in a
' dati_trimestre with the amounts recomputed for that year and quarter in the four
' m_capitalizzazioni_* arrays. The first entries of lista_competenze_cartacee match the values of
' tipo_competenza by position, and any entries after them are summed as bank expenses. For each
' kind it writes a row with the paper debit/credit pair, the recomputed pair, their difference,
' and that difference as a fraction of the paper net. An expenses row, a totals row and a bold
' balance row follow. If nothing concerns the quarter, the grid is rebuilt with five columns and
' only a title and a notice are written.
Partial Public Class ricalcolatore
    Implements IDisposable

    ''' <summary>
    ''' Every amount is kept in credit-positive form (avere minus dare) or debit-positive form (dare
    ''' minus avere), and each total accumulates only magnitudes. Every difference cell is
    ''' recomputed net minus paper net, both in credit-positive form.
    ''' </summary>
    Private Sub scrivi_riassunto_competenza(ByVal trimestre As dati_trimestre)
        Dim spese, poste_buone, poste_attive As Double
        Dim scritte As String
        Dim importo, importo_creditori, importo_spese_dirimpetto, _
            totale_poste_passive, totale_poste_buone, _
            totale_interessi_creditori, totale_interessi_debitori As Double
        Dim competenze As Array
        Dim scorriRiga As Integer
        Dim esiste_dato As Boolean

        totale_poste_passive = 0 : totale_poste_buone = 0 : totale_interessi_creditori = 0 : totale_interessi_debitori = 0
        ' The enum values in declaration order drive the row loop, and index scorriRiga addresses
        ' both this array and lista_competenze_cartacee. The paper list must therefore hold at
        ' least as many entries as tipo_competenza has values.
        competenze = [Enum].GetValues(GetType(tipo_competenza))

        Dim style As New DataGridViewCellStyle
        ' The bold font is derived from the grid's own font, so only the weight changes on the
        ' balance row.
        style.Font = New Font(m_DataGrid.Font, FontStyle.Bold)

        spese = 0
        ' Only the entries after the enum-matched ones count as expenses. For example, with three
        ' enum values and a list of five entries, indices 3 and 4 are summed; if the list has no
        ' extra entries the loop runs zero times and spese stays 0.
        For scorriRiga = competenze.GetUpperBound(0) + 1 To trimestre.lista_competenze_cartacee.Count - 1
            spese = spese + (trimestre.lista_competenze_cartacee(scorriRiga).avere - _
                trimestre.lista_competenze_cartacee(scorriRiga).dare)
        Next

        ' All four recomputed arrays are indexed as (anno - ANNO_OFFSET, quarto - 1), so a quarter
        ' numbered 1–4 maps to column 0–3. A non-Nothing list counts as data even if it is empty.
        esiste_dato = Not IsNothing(m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or _
            Not IsNothing(m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or _
            Not IsNothing(m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Or _
            Not IsNothing(m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1))
        ' The paper entries are scanned only when no recomputed list exists; a single entry with a
        ' nonzero dare or avere is enough.
        If Not esiste_dato Then
            For scorriRiga = competenze.GetLowerBound(0) To competenze.GetUpperBound(0)
                esiste_dato = esiste_dato Or Not (trimestre.lista_competenze_cartacee(scorriRiga).dare = 0 And trimestre.lista_competenze_cartacee(scorriRiga).avere = 0)
            Next
        End If
        ' Net expenses that cancel to exactly zero do not count as data on their own.
        esiste_dato = esiste_dato Or Not (spese = 0)

        If Not esiste_dato Then
            ' sono qui == non c'è traccia di nessun conto affidamento caduto in casa in questo
            ' trimestre, e neppure depositi titoli con relative spese
            For scorriColonna As Integer = Me.m_DataGrid.Columns.Count - 1 To 0 Step -1
                ' Columns are removed from the last index down, so each RemoveAt leaves the
                ' remaining indices valid.
                Me.m_DataGrid.Columns(scorriColonna).Dispose()
                m_DataGrid.Columns.RemoveAt(scorriColonna)
            Next
            ' The no-data layout has five fill columns; the title goes in the first cell and the
            ' notice in the third cell of the next row.
            For nuovaColonna As Integer = 1 To 5
                Dim txtCell As New DataGridViewTextBoxColumn

                txtCell.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                txtCell.SortMode = DataGridViewColumnSortMode.NotSortable
                m_DataGrid.Columns.Add(txtCell)
                txtCell = Nothing
            Next
            ' Resetting the row to -1 lets the following Aggiungi_riga call produce row 0 for the
            ' notice, after the title is written.
            m_row_index = -1 : m_col_index = 0
            scritte = "TRIMESTRE "
            scritte = scritte & trimestre.quarto.ToString & "-" & trimestre.anno.ToString
            Scrivi_cella(scritte, tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Aggiungi_riga()
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella("Nessun dato di pertinenza", tipo_formato.testo, DataGridViewContentAlignment.MiddleCenter)
            ' mi fermo qui
            Exit Sub
        End If

        ' From here on the layout comes from scrivi_intestazione_riassunto, which replaces the
        ' five-column shape used above.
        scrivi_intestazione_riassunto()

        ' Recomputed creditor interest is summed credit-positive, so a positive value favours the
        ' account holder.
        importo_creditori = 0
        If Not IsNothing(m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            For Each m In m_capitalizzazioni_creditori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                importo_creditori = importo_creditori + m.avere - m.dare
            Next
        End If

        ' Recomputed debtor interest, CMS (poste_attive) and expenses (poste_buone) are summed
        ' with the signs shown. Debtor interest and CMS are debit-positive, while expenses are
        ' credit-positive like the paper spese.
        importo_spese_dirimpetto = 0
        If Not IsNothing(m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            For Each m In m_capitalizzazioni_debitori(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                importo_spese_dirimpetto = importo_spese_dirimpetto - m.avere + m.dare
            Next
        End If

        poste_attive = 0
        If Not IsNothing(m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            For Each m In m_capitalizzazioni_CMS(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                poste_attive = poste_attive - m.avere + m.dare
            Next
        End If

        poste_buone = 0
        If Not IsNothing(m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)) Then
            For Each m In m_capitalizzazioni_spese(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1)
                poste_buone = poste_buone + m.avere - m.dare
            Next
        End If

        ' Conversion runs only when the recomputed quarter's currency and the quarter's own
        ' currency differ, as lira against euro in either direction. Matching currencies leave the
        ' four sums untouched.
        If m_capitalizzazioni_valuta(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = tipo_valuta.lira And _
            trimestre.tipo_valuta = tipo_valuta.euro Then
            riga_valori_competenza.Converti_Euro2Lira(importo_creditori)
            riga_valori_competenza.Converti_Euro2Lira(importo_spese_dirimpetto)
            riga_valori_competenza.Converti_Euro2Lira(poste_attive)
            riga_valori_competenza.Converti_Euro2Lira(poste_buone)
        ElseIf m_capitalizzazioni_valuta(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1) = tipo_valuta.euro And _
            trimestre.tipo_valuta = tipo_valuta.lira Then
            riga_valori_competenza.Converti_Lira2Euro(importo_creditori)
            riga_valori_competenza.Converti_Lira2Euro(importo_spese_dirimpetto)
            riga_valori_competenza.Converti_Lira2Euro(poste_attive)
            riga_valori_competenza.Converti_Lira2Euro(poste_buone)
        End If

        For scorriRiga = competenze.GetLowerBound(0) To competenze.GetUpperBound(0)
            ' Each pass opens a new row and writes eight cells: label and paper dare/avere, label
            ' and recomputed debit/credit, the difference, and the ratio.
            Aggiungi_riga()

            If CType(competenze.GetValue(scorriRiga), tipo_competenza) = tipo_competenza.tasso_credito Then
                Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' A Double used as a condition is true when nonzero. A credit row with both paper
                ' amounts at zero therefore shows a blank dare and a 0 in the avere column.
                If trimestre.lista_competenze_cartacee(scorriRiga).dare Then
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    If trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    End If
                Else
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                End If

                ' Only the net paper amount of the row is added, to whichever side it falls on.
                ' For example, dare 30 and avere 10 add 20 to totale_poste_passive; equal amounts
                ' add 0 to totale_poste_buone.
                If trimestre.lista_competenze_cartacee(scorriRiga).dare > trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                    totale_poste_passive = totale_poste_passive - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                Else
                    totale_poste_buone = totale_poste_buone + (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                End If

                Scrivi_cella("Interessi creditori (netti)", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' A negative net creditor sum means the recomputation yields a charge, so its
                ' magnitude is shown and totalled on the debit side.
                If importo_creditori < 0 Then
                    Scrivi_cella(-importo_creditori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    totale_interessi_debitori = totale_interessi_debitori - importo_creditori
                Else
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(importo_creditori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    totale_interessi_creditori = totale_interessi_creditori + importo_creditori
                End If

                ' Example: recomputed creditor interest 120 against paper avere 100 and dare 0
                ' gives importo 20.
                importo = importo_creditori - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
            ElseIf CType(competenze.GetValue(scorriRiga), tipo_competenza) = tipo_competenza.tasso_debito Then
                Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' Debit-type rows mirror the credit case. When avere is zero, dare is written even
                ' if it is also zero, so an empty row shows 0 in the dare column.
                If trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                    If trimestre.lista_competenze_cartacee(scorriRiga).dare Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    End If
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                End If

                If trimestre.lista_competenze_cartacee(scorriRiga).dare > trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                    totale_poste_passive = totale_poste_passive - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                Else
                    totale_poste_buone = totale_poste_buone + (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                End If

                Scrivi_cella("Interessi debitori", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' A negative debit-positive sum is really a credit, so its magnitude is placed in
                ' the credit column and credit total.
                If importo_spese_dirimpetto < 0 Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(-importo_spese_dirimpetto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    totale_interessi_creditori = totale_interessi_creditori - importo_spese_dirimpetto
                Else
                    Scrivi_cella(importo_spese_dirimpetto, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    totale_interessi_debitori = totale_interessi_debitori + importo_spese_dirimpetto
                End If

                ' Negating the debit-positive sum puts it in credit-positive form. For example,
                ' recomputed charge 150 against paper dare 200 gives -150 - (-200) = 50.
                importo = -importo_spese_dirimpetto - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
            ElseIf CType(competenze.GetValue(scorriRiga), tipo_competenza) = tipo_competenza.CMS Then
                Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                If trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                    If trimestre.lista_competenze_cartacee(scorriRiga).dare Then
                        Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Else
                        Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    End If
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).avere, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                Else
                    Scrivi_cella(trimestre.lista_competenze_cartacee(scorriRiga).dare, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                End If

                If trimestre.lista_competenze_cartacee(scorriRiga).dare > trimestre.lista_competenze_cartacee(scorriRiga).avere Then
                    totale_poste_passive = totale_poste_passive - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                Else
                    totale_poste_buone = totale_poste_buone + (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
                End If

                Scrivi_cella("Commissione massimo scoperto", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
                ' The CMS row follows exactly the same sign and column rules as debtor interest,
                ' using poste_attive.
                If poste_attive < 0 Then
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    Scrivi_cella(-poste_attive, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    totale_interessi_creditori = totale_interessi_creditori - poste_attive
                Else
                    Scrivi_cella(poste_attive, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
                    Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
                    totale_interessi_debitori = totale_interessi_debitori + poste_attive
                End If

                importo = -poste_attive - (trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare)
            Else
                ' Reached only if tipo_competenza gains a value that none of the three branches
                ' handles.
                Throw New NotSupportedException("Ricalcolatore.scrivi_riassunto_competenza(): Unknown competenza type.")
            End If

            Scrivi_cella(importo, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

            ' The ratio divides the absolute difference by the absolute paper net.
            ' EPSILON_DIVISION_ZERO keeps the divisor above zero, so a nonzero difference against
            ' a zero paper amount yields a huge ratio. Example: 50 / (200 + EPSILON_DIVISION_ZERO)
            ' ≈ 0.25.
            importo = Math.Abs(importo) / (Math.Abs(trimestre.lista_competenze_cartacee(scorriRiga).avere - trimestre.lista_competenze_cartacee(scorriRiga).dare) + _
                            EPSILON_DIVISION_ZERO)
            ' Only an exact zero shows the text "0", which happens when the difference is exactly
            ' zero.
            If importo = 0 Then
                Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            ElseIf importo <= 1 Then
                Scrivi_cella(importo, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
            Else
                ' Any ratio above 1 is replaced by the text ">100" instead of a number.
                Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
            End If
        Next
        Aggiungi_riga()
        Scrivi_cella("Spese/storni/rettif. banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' A zero net expense takes the else branch and shows 0 in the dare column while adding
        ' nothing to the totals.
        If spese > 0 Then
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            totale_poste_buone = totale_poste_buone + spese
        Else
            Scrivi_cella(-spese, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            totale_poste_passive = totale_poste_passive - spese
        End If

        Scrivi_cella("Spese/storni/rettif. banca", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' Positive recomputed expenses are credit-side; zero or negative values go to the debit
        ' column, and their magnitude is added to the debit total.
        If poste_buone > 0 Then
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(poste_buone, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            totale_interessi_creditori = totale_interessi_creditori + poste_buone
        Else
            Scrivi_cella(-poste_buone, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            totale_interessi_debitori = totale_interessi_debitori - poste_buone
        End If

        ' The expense difference is credit-positive on both sides, like the rows above, and its
        ' ratio is taken against the paper net spese.
        importo = poste_buone - spese
        Scrivi_cella(importo, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        importo = Math.Abs(importo) / (Math.Abs(spese) + _
                        EPSILON_DIVISION_ZERO)
        If importo = 0 Then
            Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ElseIf importo <= 1 Then
            Scrivi_cella(importo, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If

        Aggiungi_riga()
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        ' The totals row holds the paper debit and credit totals, then the recomputed debit and
        ' credit totals, in the same columns as the rows above.
        Scrivi_cella(totale_poste_passive, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(totale_poste_buone, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella("Totali", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
        Scrivi_cella(totale_interessi_debitori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        Scrivi_cella(totale_interessi_creditori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        ' Two rows are added: the first stays blank as a separator, and the second is the current
        ' row that receives the bold style.
        Aggiungi_riga()
        Aggiungi_riga()

        ' Marca di neretto la riga corrente
        m_DataGrid.Rows(m_row_index).DefaultCellStyle = style

        ' Equal paper totals count as Sbilancio with amount 0 in the dare column. Otherwise the
        ' positive gap goes to the column of the larger side.
        If totale_poste_passive >= totale_poste_buone Then
            Scrivi_cella("Sbilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella(totale_poste_passive - totale_poste_buone, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Else
            Scrivi_cella("Bilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(-totale_poste_passive + totale_poste_buone, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        End If

        ' The recomputed totals are labelled and placed by the same rule as the paper ones.
        If totale_interessi_debitori >= totale_interessi_creditori Then
            Scrivi_cella("Sbilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella(totale_interessi_debitori - totale_interessi_creditori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
        Else
            Scrivi_cella("Bilancio competenze", tipo_formato.testo, DataGridViewContentAlignment.MiddleLeft)
            Scrivi_cella("", tipo_formato.testo, DataGridViewContentAlignment.NotSet)
            Scrivi_cella(-totale_interessi_debitori + totale_interessi_creditori, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)
        End If

        ' The overall difference is recomputed net minus paper net. Example: paper passive 300 and
        ' buone 100 give -200; recomputed debit 250 and credit 100 give -150; the difference is
        ' -150 - (-200) = 50.
        importo = totale_interessi_creditori - totale_interessi_debitori - (totale_poste_buone - totale_poste_passive)
        Scrivi_cella(importo, tipo_formato.interessi, DataGridViewContentAlignment.MiddleRight)

        ' As in each row, the ratio uses the magnitude of the paper net. In the example above it
        ' is 50 / 200 = 0.25, while an even paper balance with any nonzero difference shows
        ' ">100".
        importo = Math.Abs(importo) / (Math.Abs(totale_poste_buone - totale_poste_passive) + _
                        EPSILON_DIVISION_ZERO)
        If importo = 0 Then
            Scrivi_cella("0", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        ElseIf importo <= 1 Then
            Scrivi_cella(importo, tipo_formato.tasso, DataGridViewContentAlignment.MiddleRight)
        Else
            Scrivi_cella(">100", tipo_formato.testo, DataGridViewContentAlignment.MiddleRight)
        End If
    End Sub

End Class
