' Keeps the usury form's derived state in step with its combo boxes and calculators, and manages
' the windows around it. carica_numeri_trimestrali rebuilds one of three per-quarter lists of
' dati_usura (0 bank, 1 bank enucleated, 2 recalculator) from the quarters of m_conto, and marks a
' list valid only when the matching calculator has run. Aggiorna_stato_usura copies the combo
' selections into m_stato_usura_corrente and shows the adjustment controls only while a
' recalculator exists. Aggiorna_differenze_caricamento reduces the two loading choices to one
' origin value. The remaining methods refresh the grid of the visible tab, open the account note,
' and close the bank or recalculation detail windows.
Partial Public Class Form_banca_usura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values outside 0 to 2 match no branch, so nothing is reset or loaded.
    ''' </summary>
    Private Sub carica_numeri_trimestrali(ByVal val_numeri As Integer)
        'val_numeri = 0 BANCA
        'val_numeri = 1 BANCA ENUCLEATO
        'val_numeri = 2 RICALCOLATORE

        If val_numeri = 0 Then 'BANCA
            ' Reset comes before the check, so when the bank calculator has not run, or its last
            ' run was enucleated, the slot is left as resetta_numeri_trimestrali leaves it and is
            ' not marked valid here.
            resetta_numeri_trimestrali(val_numeri)
            ' Within one call, slot 0 accepts only a non-enucleated bank run and slot 1 only an
            ' enucleated one; And evaluates both operands.
            If m_calcolatore_banca.IsCalcolato And m_calcolatore_banca.IsCalcolatoEnucleato = False Then
                m_numeri_trimestrali(val_numeri) = New List(Of dati_usura)

                ' Adds one entry per quarter in the enumeration order of m_conto(1997, 2), so
                ' index i of the list matches the i-th quarter.
                For Each trimestre_iesimo As dati_trimestre In m_conto(1997, 2)
                    m_numeri_trimestrali(val_numeri).Add(trimestre_iesimo.dati_usura_calcolo_banca)
                Next

                m_numeri_trimestrali_validi(val_numeri) = True
            End If


        ElseIf val_numeri = 1 Then 'BANCA ENUCLEATO
            resetta_numeri_trimestrali(val_numeri)
            If m_calcolatore_banca.IsCalcolato And m_calcolatore_banca.IsCalcolatoEnucleato = True Then
                m_numeri_trimestrali(val_numeri) = New List(Of dati_usura)

                ' Reads the same property as slot 0; the enucleated run is told apart only by the
                ' IsCalcolatoEnucleato flag checked above.
                For Each trimestre_iesimo As dati_trimestre In m_conto(1997, 2)
                    m_numeri_trimestrali(val_numeri).Add(trimestre_iesimo.dati_usura_calcolo_banca)
                Next

                m_numeri_trimestrali_validi(val_numeri) = True
            End If

        ElseIf val_numeri = 2 Then 'RICALCOLATORE
            resetta_numeri_trimestrali(val_numeri)
            If m_ricalcolatore.IsCalcolato Then
                m_numeri_trimestrali(val_numeri) = New List(Of dati_usura)

                For Each trimestre_iesimo As dati_trimestre In m_conto(1997, 2)
                    ' The recalculator slot reads dati_usura_ricalcolo instead of the bank field.
                    m_numeri_trimestrali(val_numeri).Add(trimestre_iesimo.dati_usura_ricalcolo)
                Next

                m_numeri_trimestrali_validi(val_numeri) = True
            End If

        End If
    End Sub

    Private Sub Aggiorna_stato_usura() 'L'ordine e' importante perche' per esempio la enucleazione degli usurai dipende dal conto di usura, 
        'quindi il conto di usura deve essere fissato prima. Poi ci sono elementi di usura che dipendono dai numeri degli usurai, quindi debbono venire dopo

        Dim val_conto_usura As tipo_conto_usura = gestore_usura_datagrid.tipo_conto_associa_indice(conto_usura_ComboBox.SelectedItem)

        Dim val_rettifica_competenze As tipo_rettifica_competenze_usura = gestore_usura_datagrid.tipo_rettifica_competenze_usura_associa_indice(rettifica_competenze_ComboBox.SelectedItem)

        Dim val_caricamento_numeri As tipo_caricamento_numeri_usura = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)

        Dim val_caricamento_competenze As tipo_caricamento_competenze_usura = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' The check box is reset only when one of the five settings really changes, so reselecting
        ' the same conto_usura leaves it as it is. The formula is compared by raw SelectedIndex
        ' rather than through gestore_usura_datagrid.
        If m_stato_usura_corrente.conto_usura <> val_conto_usura OrElse _
        m_stato_usura_corrente.caricamento_numeri <> val_caricamento_numeri OrElse _
        m_stato_usura_corrente.caricamento_competenze <> val_caricamento_competenze OrElse _
        m_stato_usura_corrente.formula_rettifiche <> formula_rettifiche_ComboBox.SelectedIndex OrElse _
        m_stato_usura_corrente.rettifica_competenze <> val_rettifica_competenze Then

            ' All five fields are overwritten together, so after this block m_stato_usura_corrente
            ' mirrors the current combos.
            m_stato_usura_corrente.conto_usura = val_conto_usura
            m_stato_usura_corrente.caricamento_numeri = val_caricamento_numeri
            m_stato_usura_corrente.caricamento_competenze = val_caricamento_competenze
            m_stato_usura_corrente.formula_rettifiche = formula_rettifiche_ComboBox.SelectedIndex
            m_stato_usura_corrente.rettifica_competenze = val_rettifica_competenze

            ' Any change clears rettifiche_coerenti, so the user has to tick it again for the new
            ' settings.
            rettifiche_coerenti_CheckBox.Checked = False

        End If


        ' The adjustment controls appear only while m_ricalcolatore exists.
        ' rettifica_ricalcolo_Button is hidden on both paths.
        If Not IsNothing(m_ricalcolatore) Then

            formula_rettifiche_Label.Visible = True
            formula_rettifiche_ComboBox.Visible = True
            rettifica_competenze_Label.Visible = True
            rettifica_competenze_ComboBox.Visible = True
            rettifiche_coerenti_Label.Visible = True
            rettifiche_coerenti_CheckBox.Visible = True
            rettifica_ricalcolo_Button.Visible = False

        Else

            formula_rettifiche_Label.Visible = False
            formula_rettifiche_ComboBox.Visible = False
            rettifica_competenze_Label.Visible = False
            rettifica_competenze_ComboBox.Visible = False
            rettifiche_coerenti_Label.Visible = False
            rettifiche_coerenti_CheckBox.Visible = False

            rettifica_ricalcolo_Button.Visible = False

        End If


    End Sub

    Private Sub Aggiorna_differenze_caricamento()

        Dim val_caricamento_numeri As tipo_caricamento_numeri_usura = gestore_usura_datagrid.tipo_caricamento_numeri_associa_indice(caricamento_numeri_ComboBox.SelectedItem)

        Dim val_caricamento_competenze As tipo_caricamento_competenze_usura = gestore_usura_datagrid.tipo_caricamento_competenze_associa_indice(caricamento_competenze_ComboBox.SelectedItem)

        ' The two same-origin pairs and the two mixed pairs must be tested before the single-side
        ' cases; otherwise banca with banca would fall into solo_numeri. For example, numeri
        ' banca_enucleato with competenze banca gives numeri_enucleato_competenze_banca.
        If val_caricamento_numeri = tipo_caricamento_numeri_usura.banca AndAlso val_caricamento_competenze = tipo_caricamento_competenze_usura.banca Then
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.entrambi_uguali
        ElseIf val_caricamento_numeri = tipo_caricamento_numeri_usura.banca_enucleato AndAlso val_caricamento_competenze = tipo_caricamento_competenze_usura.banca_enucleato Then
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.entrambi_uguali
        ElseIf val_caricamento_numeri = tipo_caricamento_numeri_usura.banca AndAlso val_caricamento_competenze = tipo_caricamento_competenze_usura.banca_enucleato Then
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_banca_competenze_enucleato
        ElseIf val_caricamento_numeri = tipo_caricamento_numeri_usura.banca_enucleato AndAlso val_caricamento_competenze = tipo_caricamento_competenze_usura.banca Then
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.numeri_enucleato_competenze_banca
        ElseIf val_caricamento_numeri = tipo_caricamento_numeri_usura.banca OrElse val_caricamento_numeri = tipo_caricamento_numeri_usura.banca_enucleato Then
            ' Reached only when the numbers come from the bank and the fees do not, because every
            ' bank/bank pairing was handled above.
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.solo_numeri
        ElseIf val_caricamento_competenze = tipo_caricamento_competenze_usura.banca OrElse val_caricamento_competenze = tipo_caricamento_competenze_usura.banca_enucleato Then
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.solo_competenze
        Else
            ' Neither numbers nor fees are loaded from the bank, in either variant.
            origine_banca_numeri_competenze = tipo_origine_banca_numeri_competenze.nessuno
        End If

    End Sub

    Private Sub RefreshAllGrids()

        ' Only the grid on the visible tab is refreshed, matched by tab page name. A selected tab
        ' whose name is not listed here refreshes nothing.
        If TabControl.SelectedTab Is TabControl.TabPages("usura1int_TabPage") Then
            RefreshDatagrids(usura1int_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura1one_TabPage") Then
            RefreshDatagrids(usura1one_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura2_TabPage") Then
            RefreshDatagrids(usura2_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura3_TabPage") Then
            RefreshDatagrids(usura3_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura4_TabPage") Then
            RefreshDatagrids(usura4_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura5_TabPage") Then
            RefreshDatagrids(usura5_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura6_TabPage") Then
            RefreshDatagrids(usura6_DataGrid, False)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("usura7_TabPage") Then
            RefreshDatagrids(usura7_DataGrid, False)

        End If

    End Sub

    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick

        ' The dialog is modal, and a form shown with ShowDialog is not disposed on close, so
        ' Dispose is called explicitly.
        Dim val_Form_nota_conto As New Form_nota_conto(m_conto)
        val_Form_nota_conto.ShowDialog()
        val_Form_nota_conto.Dispose()
    End Sub


    Private Sub Chiudi_form_banca()
        ' An exception from any Close ends the method quietly, leaving the later forms in the list
        ' open.
        Try

            ' Forms are gathered first and closed afterwards, because closing one removes it from
            ' OpenForms and would break an enumeration still running over it.
            Dim lista_temporanea As New List(Of Form)

            For Each item As Form In My.Application.OpenForms
                ' Only the bank account and bank quarter windows are closed; other open forms,
                ' this one included, are left alone.
                If TypeOf item Is Form_banca_conto _
                Or TypeOf item Is Form_banca_trimestre Then
                    lista_temporanea.Add(item)
                End If
            Next

            For Each item As Form In lista_temporanea
                item.Close()
            Next

            If lista_temporanea.Count > 0 Then
                lista_temporanea.Clear()
            End If
            lista_temporanea = Nothing

        Catch

        End Try

    End Sub

    Private Sub Chiudi_form_ricalcolo()

        ' Same collect-then-close pattern as Chiudi_form_banca, applied to the recalculation
        ' account and quarter windows, with exceptions likewise swallowed.
        Try
            Dim lista_temporanea As New List(Of Form)

            For Each item As Form In My.Application.OpenForms
                If TypeOf item Is Form_ricalcolo_conto _
                Or TypeOf item Is Form_ricalcolo_trimestre Then
                    lista_temporanea.Add(item)
                End If
            Next

            For Each item As Form In lista_temporanea
                item.Close()
            Next

            If lista_temporanea.Count > 0 Then
                lista_temporanea.Clear()
            End If
            lista_temporanea = Nothing

        Catch

        End Try

    End Sub

End Class
