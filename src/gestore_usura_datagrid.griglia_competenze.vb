' Fills the competence columns of the usury grid, one quarter per row, from a list of quarterly
' data, then spreads an annual CMS lump over the quarters it covers. Rows are filled in order
' starting at m_ROW_OFFSET, and filling stops at the first row that is neither a euro nor a lire
' row. Rows whose CMS must be spread are marked with the tag "salto" in the CMS cell, and the flag
' m_salto_CMS records that at least one row was marked. Once the values are written, each row is
' recalculated and the grid totals are refreshed.
Imports CGModel.ModuloRateizzazioneBanca.TipoCalcoloUsura
Imports CGModel.ModuloRateizzazioneBanca
Imports CGModel

Partial Public Class gestore_usura_datagrid


#Region " Gestione medie periodo iniziale 1 "

    ''' <summary>
    ''' The list is read by position, so it needs at least as many entries as there are consecutive
    ''' euro or lire rows from m_ROW_OFFSET. Otherwise indexing it fails.
    ''' </summary>
    Public Sub Aggiorna_Griglia_Competenze(l_dati_trimestrali_competenze As List(Of dati_usura), _
                                   Optional azzera_CMS As Boolean = False)

        Dim i As Integer
        Dim i_riga As Integer

        Dim l_gestore_usura As gestore_usura_datagrid

        Dim dt1 As dati_trimestre


        Dim r As Double
        Dim r_old As Long
        Dim rr As Integer
        Dim rr_old As Long
        Dim r_temp As Long


        Abilita_cursore_attesa()

        ' The previous flag value is kept and put back at the end, so a caller that had already
        ' raised it keeps it raised.
        Dim OnModifying_precedente As Boolean = m_OnModifying
        m_OnModifying = True
        i_riga = 0

        i = 0

        r_old = 0
        rr_old = 0

        ' The flag is reset so that a mark left by an earlier fill cannot start a redistribution.
        m_salto_CMS = False

        For i_riga = m_ROW_OFFSET To m_usura_DataGrid.Rows.Count - 1

            If Not (IsRowEuro(i_riga) Or IsRowLire(i_riga)) Then
                Exit For
            End If

            With m_usura_DataGrid.Rows(i_riga)

                .Cells.Item(Me.m_Iinteressi).Value = l_dati_trimestrali_competenze(i).interessi_debitori + _
                l_dati_trimestrali_competenze(i).rettifica_banca_interessi

                ' CMS is forced to zero on request, for BdI_vigente quarters up to 2005, and for
                ' BdI_vig_cass_18 quarters up to 31 March 1997. The "salto" tag is still applied
                ' below even when CMS is zeroed.
                If azzera_CMS OrElse _
                    (m_tipo = tipo_calcolo_usura.BdI_vigente And CDate(.Cells(Me.m_Itrimestre).Value).Year <= 2005) OrElse _
                    (m_tipo = tipo_calcolo_usura.BdI_vig_cass_18 And CDate(.Cells(Me.m_Itrimestre).Value) <= #3/31/1997#) Then
                    .Cells.Item(Me.m_ICMS).Value = 0
                    GoTo salta

                End If


                .Cells.Item(Me.m_ICMS).Value = l_dati_trimestrali_competenze(i).CMS + _
                l_dati_trimestrali_competenze(i).rettifica_banca_CMS

salta:
                If l_dati_trimestrali_competenze(i).salto_CMS_annuale Then
                    Me.m_salto_CMS = True
                    .Cells(Me.m_ICMS).Tag = "salto"
                Else
                    .Cells(Me.m_ICMS).Tag = ""
                End If

                .Cells(Me.m_ICMS).Style.BackColor = .Cells.Item(Me.m_Iinteressi).Style.BackColor

                ' The bank corrections added to interest and CMS are taken out of expenses, so the
                ' row's overall total does not change.
                .Cells(Me.m_Ispese).Value = l_dati_trimestrali_competenze(i).spese - _
                                            (l_dati_trimestrali_competenze(i).rettifica_banca_interessi + _
                                                    l_dati_trimestrali_competenze(i).rettifica_banca_CMS)
                .Cells(Me.m_Ialtrespese).Value = l_dati_trimestrali_competenze(i).altre_spese

                .Cells(Me.m_Irettificausura_interessi).Value = l_dati_trimestrali_competenze(i).rettifica_usura_interessi

                .Cells(Me.m_Irettificausura_CMS).Value = l_dati_trimestrali_competenze(i).rettifica_usura_CMS

                .Cells(Me.m_Irettificausura_spese).Value = l_dati_trimestrali_competenze(i).rettifica_usura_spese

            End With

            i = i + 1

        Next

        ' Gestione del salto del CMS
        '
        ' Il salto annuale del CMS viene tutto indicato a spese del trimestre che apre l'anno.
        ' Per mantenere il dato della competenza annuale viene ripartito tra i quattro trimestri 
        ' l'ammontare annuo CMS calcolato.
        '

        If Me.m_salto_CMS Then

            i = 0
            i_riga = 0

            For Each dt1 In m_trimestri

                With m_usura_DataGrid.Rows(m_ROW_OFFSET + i)

                    ' Tags are cleared below as rows are handled, so each run of marked rows is
                    ' handled only once.
                    If String.Compare(.Cells(m_ICMS).Tag, "salto", True) = 0 Then

                        Dim maxscoperto_Anno As Long = 0

                        r_old = 0
                        rr_old = 0
                        rr = 0
                        r = 0

                        ' Scans forward until the first unmarked row, which holds the annual
                        ' amount (rr_old). rr counts the rows visited, and the weights are summed
                        ' for every visited row, including that unmarked one.
                        For i_riga = i To m_trimestri.Count - 1

                            rr = rr + 1

                            maxscoperto_Anno = maxscoperto_Anno + _
                            Calcola_AccScoperto(m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_Iaccordato).Value, _
                                                m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_Imaxscoperto).Value)

                            If String.Compare(m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Tag, _
                                "salto", True) <> 0 Then
                                rr_old = m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Value

                                Exit For

                            End If
                        Next


                        ' r_temp starts at the full annual amount, and each share is subtracted
                        ' from it as it is assigned. The unmarked row then gets the remainder, so
                        ' the shares always add up exactly to rr_old despite rounding.
                        r_temp = rr_old

                        For i_riga = i To m_trimestri.Count - 1

                            If String.Compare(m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Tag, _
                                "salto", True) <> 0 Then

                                m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Value = r_temp

                                m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Style.BackColor = Color.Coral

                                Exit For

                            End If

                            ' Example: the weights are 100, 100 and 200 for three marked rows and
                            ' 100 for the unmarked row, so the total is 500, and rr_old is 1000.
                            ' The marked rows get 200, 200 and 400, and the unmarked row gets 1000
                            ' - 800 = 200.
                            If maxscoperto_Anno > 0 Then

                                r = (rr_old / maxscoperto_Anno) * Calcola_AccScoperto(m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_Iaccordato).Value, _
                                                                                      m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_Imaxscoperto).Value)

                            Else

                                ' With no weights, the amount is split evenly over rr rows. For
                                ' example, 1000 over 4 rows gives 250 each, and the remainder of
                                ' 250 goes to the unmarked row.
                                r = (rr_old / rr)

                            End If

                            m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Value = CLng(r)

                            r_temp = r_temp - CLng(r)

                            m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Tag = ""

                            m_usura_DataGrid.Rows(m_ROW_OFFSET + i + i_riga - i).Cells(Me.m_ICMS).Style.BackColor = Color.Aquamarine

                        Next

                    End If
                End With

                i = i + 1

            Next

        End If

        ' Each row is recalculated only after every CMS value is final, so the redistributed
        ' shares are included.
        For i_riga = Me.m_ROW_OFFSET To m_usura_DataGrid.Rows.Count - 1

            If Not (IsRowEuro(i_riga) Or IsRowLire(i_riga)) Then Exit For
            Me.Aggiorna_Riga(i_riga, False, False, False, True)

        Next

        Aggiorna_Totali()

        m_OnModifying = OnModifying_precedente

        Ripristina_cursore()

    End Sub

    ''' <summary>
    ''' Gives the weight used to spread CMS: the credit line, or the maximum overdraft when the
    ''' credit line is 0 or Long.MaxValue.
    ''' </summary>
    Private Function Calcola_AccScoperto(accordato As Long, maxscoperto As Long) As Long

        If accordato = 0 Or accordato = Long.MaxValue Then

            Calcola_AccScoperto = maxscoperto

        Else

            Calcola_AccScoperto = accordato

        End If

    End Function


#End Region
End Class
