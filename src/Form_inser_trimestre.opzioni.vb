' Manages the option controls and the account-name box of the quarter-entry form. Switching tabs
' relabels the shared load and save buttons and refreshes that tab's grids. The settlement and CMS
' combo boxes can copy their selected index into every allocated quarter, and the global
' remittance button rewrites the remittance of every movement in every quarter. Most handlers set
' the shared m_modified_controls flag. Three key handlers share two flags so that Enter or Escape
' in the account-name box leaves the box instead of being typed.
Imports System.Drawing.Printing
Imports System.threading
Imports System.Runtime

Partial Public Class Form_inser_trimestre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One pair of Carica/Salva buttons serves every tab: the three data tabs get matching
    ''' captions, and any other tab hides both buttons.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        If TabControl.SelectedTab Is m_scalare_tab Then
            Carica_Button.Visible = True
            Carica_Button.Text = "Carica scalare"
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva scalare"
        ElseIf TabControl.SelectedTab Is m_movimenti_tab Then
            Carica_Button.Visible = True
            Carica_Button.Text = "Carica movimenti"
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva movimenti"
        ElseIf TabControl.SelectedTab Is m_competenze_tab Then
            Carica_Button.Visible = True
            Carica_Button.Text = "Carica competenze"
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva competenze"
        Else
            Carica_Button.Visible = False
            Salva_Button.Visible = False
        End If
        ' Grids are refreshed after the captions are set. The competenze tab holds four grids, so
        ' all four are refreshed.
        If TabControl.SelectedTab Is m_scalare_tab Then
            RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is m_movimenti_tab Then
            RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is m_competenze_tab Then
            RefreshDatagrids(tassi_credito_DataGrid, False)
            RefreshDatagrids(tassi_debito_DataGrid, False)
            RefreshDatagrids(CMS_DataGrid, False)
            RefreshDatagrids(cartacee_DataGrid, False)
        End If
    End Sub

    ''' <summary>
    ''' m_modified_controls is set before the prompt, so the change counts as an edit even when the
    ''' user answers No. Existing quarters are updated, and the file is marked unsaved, only on Yes.
    ''' </summary>
    Private Sub debitori_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles debitori_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If MsgBox("Vuoi estendere questa nuova impostazione a tutti i trimestri già editati?" & vbNewLine & vbNewLine & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then
            Exit Sub
        End If
        Form_principale.FILE_SAVED = False
        ' The combo's SelectedIndex is stored as the setting itself, so the item order in the
        ' combo defines the stored values.
        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.liquidazione_debitori = debitori_liquidazione_ComboBox.SelectedIndex
        Next
    End Sub

    ''' <summary>
    ''' Same flow as the debtor handler, applied to liquidazione_creditori.
    ''' </summary>
    Private Sub creditori_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles creditori_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If MsgBox("Vuoi estendere questa nuova impostazione a tutti i trimestri già editati?" & vbNewLine & vbNewLine & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then
            Exit Sub
        End If
        Form_principale.FILE_SAVED = False
        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.liquidazione_creditori = creditori_liquidazione_ComboBox.SelectedIndex
        Next
    End Sub

    ''' <summary>
    ''' Same flow as the debtor handler, applied to liquidazione_CMS.
    ''' </summary>
    Private Sub CMS_liquidazione_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMS_liquidazione_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If MsgBox("Vuoi estendere questa nuova impostazione a tutti i trimestri già editati?" & vbNewLine & vbNewLine & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then
            Exit Sub
        End If
        Form_principale.FILE_SAVED = False
        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.liquidazione_CMS = CMS_liquidazione_ComboBox.SelectedIndex
        Next
    End Sub

    ''' <summary>
    ''' Same flow as the debtor handler, applied to saldi_CMS.
    ''' </summary>
    Private Sub saldi_CMS_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles saldi_CMS_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
        If MsgBox("Vuoi estendere questa nuova impostazione a tutti i trimestri già editati?" & vbNewLine & vbNewLine & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then
            Exit Sub
        End If
        Form_principale.FILE_SAVED = False
        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            trimestre.saldi_CMS = saldi_CMS_ComboBox.SelectedIndex
        Next
    End Sub

    Private Sub rimessa_globale_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rimessa_globale_Button.Click
        ' Nothing happens when the selection already equals the stored global remittance index.
        If m_rimessa_globale_index = tipo_rimessa_globale_ComboBox.SelectedIndex Then
            Exit Sub
        End If
        ' Cancel leaves m_rimessa_globale_index and every movement unchanged.
        If MsgBox("Vuoi utilizzare questa impostazione come default ed estenderla ai movimenti di tutti i trimestri già editati?" & vbNewLine & vbNewLine & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.Critical, MSG0x0000) = MsgBoxResult.Cancel Then
            Exit Sub
        End If
        ' Pending form input is committed before any movement is rewritten. A failure only shows a
        ' message, and the update goes on.
        If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
            MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        End If
        ' The new index becomes both this form's reference value and the program-wide default for
        ' movements.
        m_rimessa_globale_index = tipo_rimessa_globale_ComboBox.SelectedIndex
        DEFAULT_RIMESSA_MOVIMENTI = m_rimessa_globale_index
        Form_principale.FILE_SAVED = False
        For Each trimestre As dati_trimestre In m_conto.get_trimestri_allocati
            ' Quarters that are Nothing are skipped.
            If Not IsNothing(trimestre) Then
                For Each mov As riga_movimenti In trimestre.lista_movimenti
                    mov.rimessa = DEFAULT_RIMESSA_MOVIMENTI
                Next
            End If
        Next
        ' The controls are refreshed from the rewritten data, committed again, and refreshed once
        ' more after now_allocated is reset. The modified flag is cleared last because the data
        ' now matches the screen.
        Aggiorna_controlli()
        If Not committ_data(tipo_inserimento_ComboBox.SelectedIndex, Valuta_ComboBox.SelectedIndex) Then
            MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        End If
        now_allocated = False
        Aggiorna_controlli()
        m_modified_controls = False
    End Sub

    ''' <summary>
    ''' The apply button is shown only while the selection differs from the stored index. For
    ''' example, with 0 stored, choosing 1 shows it and choosing 0 again hides it.
    ''' </summary>
    Private Sub tipo_rimessa_globale_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles tipo_rimessa_globale_ComboBox.SelectionChangeCommitted
        If m_rimessa_globale_index = tipo_rimessa_globale_ComboBox.SelectedIndex Then
            rimessa_globale_Button.Hide()
        Else
            rimessa_globale_Button.Show()
        End If
    End Sub

    ''' <summary>
    ''' Only marks the form as modified; the value is read elsewhere.
    ''' </summary>
    Private Sub usura_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles usura_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub tipo_rimessa_scalare_ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles tipo_rimessa_scalare_ComboBox.SelectionChangeCommitted
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' A double-click fills the field with the current total expenses.
    ''' </summary>
    Private Sub speseUsura_TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles speseUsura_TextBox.DoubleClick
        m_speseUsura_TextBox.value = m_tot_spese_TextBox.value
        m_modified_controls = True
    End Sub

    ''' <summary>
    ''' A double-click fills the field with the current total expenses.
    ''' </summary>
    Private Sub speseNoRicalc_TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles speseNoRicalc_TextBox.DoubleClick
        m_speseNoRicalc_TextBox.value = m_tot_spese_TextBox.value
        m_modified_controls = True
    End Sub

    Private Sub NomeConto_TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_TextBox.DoubleClick
        ' Opens the note editor modally on the same account object and disposes it once it closes.
        Dim frm_nota_conto As Form_nota_conto = New Form_nota_conto(m_conto)
        frm_nota_conto.ShowDialog()
        frm_nota_conto.Dispose()
    End Sub

    Private Sub NomeConto_TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles NomeConto_TextBox.PreviewKeyDown
        ' Both flags are cleared on every key, so a flag set earlier cannot affect later keys.
        m_KeyDown_forced_tab = False
        m_KeyDown_forced_esc = False
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            m_KeyDown_forced_tab = True
            ' Marking Enter as an input key lets it reach KeyDown in this box instead of being
            ' handled as a dialog key.
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Escape Then
            m_KeyDown_forced_esc = True
            e.IsInputKey = True
        End If
    End Sub

    Private Sub NomeConto_TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NomeConto_TextBox.KeyDown
        ' For a flagged key, focus moves to the parent control, which takes the user out of the
        ' box. Any exception, such as a missing parent, is ignored.
        If m_KeyDown_forced_tab Or m_KeyDown_forced_esc Then
            Try
                Dim t_sender As Control = CType(sender, Control)
                t_sender.Parent.Focus()
                e.Handled = True
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub NomeConto_TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NomeConto_TextBox.KeyPress
        ' Also suppresses the character that Enter or Escape would otherwise send to the box.
        If m_KeyDown_forced_tab OrElse m_KeyDown_forced_esc Then
            e.Handled = True
        End If
    End Sub

End Class
