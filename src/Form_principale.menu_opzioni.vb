' Handles the main form's menus for three jobs: program options, the full corrected statement
' report, and editing of the historical rate and threshold files. The option items flip shared
' global flags, and the drop-down openings copy those flags back into the menu check marks.
' Stampa_Riepilogo and Salva_Riepilogo walk the allocated quarters of m_conto_banca and have
' m_ricalcolatore fill a fresh grid for each section. They then add a capitalisation summary and,
' when a usable bank calculation exists or is run on request, a creditor interest comparison. One
' routine collects the grids for printing and the other appends them to a text file. Each
' historical data item opens a file under the startup folder and reloads the matching tables when
' Visualizza_file returns True.
Imports System.drawing
Imports forms=System.Windows.Forms

Partial Public Class Form_principale
   Inherits System.Windows.Forms.Form

   'Gestione del messaggio popup che ricorda la modificabilità dei dati storici inseriti


#Region "Variabili globali sulla configurazione del programma"
   ''' <summary>
   ''' Only an OK answer resets the availability date parameters for the current account through
   ''' Inizializza_PARAMETRI_DATA_DISPONIBILE. Cancel, or closing the box, leaves them as they are.
   ''' </summary>
   Private Sub RipristinaDefaultToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RipristinaDefaultToolStripMenuItem.Click
      If MsgBox("Vuoi veramente ripristinare le opzioni standard per il calcolo della data disponibilità?", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Ok Then
         'ripristina il calcolo delle date disponibili secondo lo standard del programma
         funzioni_generali.Inizializza_PARAMETRI_DATA_DISPONIBILE(m_conto_banca)
      End If
   End Sub

   ''' <summary>
   ''' Needs a loaded or newly created account. When m_conto_banca is Nothing, only an error box
   ''' appears and no form is built.
   ''' </summary>
   Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
      If Not IsNothing(m_conto_banca) Then
         'Visualizza un form modale di gestione per gestire la nota di intestazione
         Dim frm_nota_conto As New Form_nota_conto(m_conto_banca)
         frm_nota_conto.ShowDialog()
         ' A form shown with ShowDialog is not disposed when it closes, so it is released
         ' explicitly once the dialog returns.
         frm_nota_conto.Dispose()
      Else
         MsgBox("E' necessario caricare o creare un nuovo conto prima di modificarne la nota testuale", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
      End If
   End Sub

   ''' <summary>
   ''' Flips the global flag without touching the item's check mark.
   ''' ToolStripMenuVerbosa_DropDownOpened brings the mark in line the next time the menu opens.
   ''' </summary>
   Private Sub AbilitaOpzioniAvanzateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbilitaOpzioniAvanzateToolStripMenuItem.Click
      ABILITA_OPZIONI_AVANZATE = Not ABILITA_OPZIONI_AVANZATE
   End Sub

   ''' <summary>
   ''' Unlike the plain toggles, this flag changes only after a Yes answer. Answering No in either
   ''' branch keeps the current setting.
   ''' </summary>
   Private Sub AbilitaMessaggiInserimentoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbilitaMessaggiInserimentoToolStripMenuItem.Click
      If ABILITA_NOTIFICHE_INSERIMENTO = True Then
         If MsgBox("Vuoi disabilitare i messaggi di notifica durante l'inserimento dei dati (eventuali anomalie appariranno automaticamente nelle righe evidenziate in giallo)", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
            ABILITA_NOTIFICHE_INSERIMENTO = False
         End If
      Else
         If MsgBox("Vuoi abilitare i messaggi di notifica durante l'inserimento dei dati (eventuali anomalie saranno comunicate mediante richieste di conferma)", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000) = MsgBoxResult.Yes Then
            ABILITA_NOTIFICHE_INSERIMENTO = True
         End If
      End If
   End Sub

   ''' <summary>
   ''' Same plain toggle as the advanced options item. The check mark is refreshed only when the
   ''' menu opens.
   ''' </summary>
   Private Sub AbilitaTooltipNelleCelleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbilitaTooltipNelleCelleToolStripMenuItem.Click
      ABILITA_TOOLTIP_INSERIMENTO = Not ABILITA_TOOLTIP_INSERIMENTO
   End Sub

   Private Sub AbilitaNotificheSecondarieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbilitaNotificheSecondarieToolStripMenuItem.Click
      ABILITA_NOTIFICHE_SECONDARIE = Not ABILITA_NOTIFICHE_SECONDARIE
   End Sub

   ''' <summary>
   ''' Runs on every opening of the menu, so the four marks mirror the current global flags even if
   ''' other code changed them meanwhile.
   ''' </summary>
   Private Sub ToolStripMenuVerbosa_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuVerbosa.DropDownOpened
      AbilitaOpzioniAvanzateToolStripMenuItem.Checked = ABILITA_OPZIONI_AVANZATE
      AbilitaMessaggiInserimentoToolStripMenuItem.Checked = ABILITA_NOTIFICHE_INSERIMENTO
      AbilitaTooltipNelleCelleToolStripMenuItem.Checked = ABILITA_TOOLTIP_INSERIMENTO
      AbilitaNotificheSecondarieToolStripMenuItem.Checked = ABILITA_NOTIFICHE_SECONDARIE
   End Sub
#End Region

#Region "Calcolo interessi e gestione banca enucleato"
   ''' <summary>
   ''' Builds one off-screen DataGridView that collects the whole report and then sends it to
   ''' PrintDataGrid. Seven sections are appended for each allocated quarter, in this order:
   ''' movements, daily balance, creditor interest, debtor interest, maximum overdraft commission,
   ''' competence summary and solutory remittances. After the loop come the capitalisation summary
   ''' and, if allowed, the creditor comparison.
   ''' </summary>
   Friend Sub Stampa_Riepilogo()

      'Creazione di un Datagridview fake
      Dim estrattoGRD As New forms.DataGridView
      'Ricostruisce l'estratto per ogni trimestre disponibile
      Dim listaTrimestri As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati()
      ' Stays True only for the very first AppendDatagrid call, so the leading separation is
      ' skipped there. With two quarters, only the first quarter's movements section gets True. If
      ' the quarter list is empty, it is still True when the capitalisation summary is appended.
      Dim primo_giro As Boolean = True
      ' Handed to every solutory remittances call and set back to Nothing right after it, so each
      ' quarter's call receives Nothing.
      Dim memo_riferimento_storni As List(Of Integer) = Nothing

      Abilita_cursore_attesa()

      For Each item_trimestre As dati_trimestre In listaTrimestri
         ' tempGrd is the form field whose CellFormatting and CellMouseEnter events are bound with
         ' Handles. Assigning a new grid to it wires those handlers to that grid, and they format
         ' cells with m_tipo_valuta, so the currency must be set before the grid is filled.
         m_tipo_valuta = item_trimestre.tipo_valuta  'serve per disegnare le linee intere

         'Disegna il resoconto rettificato
         tempGrd = New forms.DataGridView
         ' The same year and quarter are passed as both start and end, which limits the movements
         ' grid to this single quarter.
         m_ricalcolatore.Aggiorna_Griglia_Movimenti_Complessivi(tempGrd, item_trimestre.tipo_valuta, item_trimestre.anno, item_trimestre.quarto, item_trimestre.anno, item_trimestre.quarto)
         ' Each section title ends with the quarter number, a dash and the year, so sections from
         ' different quarters stay distinguishable in the collected grid.
         AppendDatagrid(estrattoGRD, tempGrd, False, "Conto movimenti " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing

         primo_giro = False  'Disattiva l'invio di separazione iniziale

         'Disegna il resoconto scalare sui giorni
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Scalare_Trimestre(tempGrd, item_trimestre.tipo_valuta, item_trimestre)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Conto scalare " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing

         'Disegna le competenze creditorie complessive (per trimestre)
         tempGrd = New forms.DataGridView
         ' The competence kind selects the grid: credit rate, debit rate or CMS. The -1 used
         ' further down produces the section titled as the competence summary.
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.tasso_credito)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Interessi creditori " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.tasso_debito)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Interessi debitori " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.CMS)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Comm. max scoperto " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, -1)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Riassunto competenze " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         tempGrd = Nothing

         'Disegna le eventuali rimesse solutorie
         tempGrd = New forms.DataGridView
         ' Solutory remittances are built per quarter with the quarter's own currency, like the
         ' movements grid.
         m_ricalcolatore.Aggiorna_Griglia_Rimesse_Solutorie(tempGrd, item_trimestre.tipo_valuta, memo_riferimento_storni, item_trimestre.anno, item_trimestre.quarto)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Rimesse solutorie " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString, primo_giro)
         memo_riferimento_storni = Nothing
         tempGrd = Nothing
      Next

      'Stampa il riepilogo delle capitalizzazioni
      m_tipo_valuta = VALUTA_EURO     'serve per disegnare le linee intere
      tempGrd = New forms.DataGridView
      ' The range from year 1900, quarter 1 to year 2100, quarter 4 goes in the same start/end
      ' positions that the per-quarter calls fill with a single quarter. The summary therefore
      ' spans every quarter in that range.
      m_ricalcolatore.Aggiorna_Griglia_Sintesi_Capitalizzazioni(tempGrd, VALUTA_EURO, 1900, 1, 2100, 4)
      AppendDatagrid(estrattoGRD, tempGrd, False, "Riepilogo capitalizzazioni (sintesi)", primo_giro)
      tempGrd = Nothing

      'Disegna il confronto degli interessi creditori
      tempGrd = New forms.DataGridView
      ' Starts at Yes, so the comparison is drawn at once when a non-enucleated bank calculation
      ' is already available.
      Dim msg As MsgBoxResult = MsgBoxResult.Yes
      ' A prompt appears when no bank calculation exists or when the existing one is enucleated.
      ' msg ends as No if the user declines or if calcolo_bancario returns False, and the
      ' comparison is then left out.
      If Not m_calcolatore_banca.IsCalcolato OrElse m_calcolatore_banca.IsCalcolatoEnucleato Then
         'L'utente è invitato ad eseguire la valutazione bancaria che prevede il calcolo dei creditori solo se questo non è già stato eseguito
         Ripristina_cursore()    'MsgBox non verrà visualizzato in caso di cursore di attesa
         msg = MsgBox("Per inserire nel riepilogo anche il confronto degli interessi creditori è necessario effettuare ora il calcolo bancario. Vuoi procedere?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000)
         Abilita_cursore_attesa()
         If msg = MsgBoxResult.Yes Then
            If m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
               'Forza il refresh della visualizzazione dell'estratto conto col nuovo calcolo eseguito
               msg = MsgBoxResult.Yes
            Else
               'Il calcolatore bancario non ha eseguto il calcolo creditori
               msg = MsgBoxResult.No
            End If
         End If
      End If
      ' When msg is No, the grid created above stays empty and is dropped without being appended.
      If msg = MsgBoxResult.Yes Then 'Disegna la tabella
         ' The table takes dettagli_creditori and credito_imposta from m_calcolatore_banca, so it
         ' reflects either the calculation just run or the one already present.
         m_ricalcolatore.Aggiorna_Griglia_Confronto_Creditori(tempGrd, VALUTA_EURO, m_calcolatore_banca.dettagli_creditori, m_calcolatore_banca.credito_imposta, 1900, 1, 2100, 4)
         AppendDatagrid(estrattoGRD, tempGrd, False, "Confronto interessi creditori", primo_giro)
      End If
      tempGrd = Nothing

      'Incolla l'intestazione in alto negli ultimi punti e visualizza in stampante
      PrintDataGrid(estrattoGRD, "Estratto conto rettificato completo", "", m_conto_banca, True)

      'Rilascia gli oggetti
      estrattoGRD = Nothing

      Ripristina_cursore()
   End Sub

   ''' <summary>
   ''' Writes the same sections as Stampa_Riepilogo, in the same order, to a text file the user
   ''' chooses, appending each grid through AppendDatagridToFile. Unlike printing, the first append
   ''' that returns False stops all later sections, and the routine ends with an error box.
   ''' </summary>
   Friend Sub Salva_Riepilogo()
      Dim listaTrimestri As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati()
      ' Starts True, so an empty quarter list still reaches the summary block. Each append then
      ' overwrites it with its own result.
      Dim conto_riuscito As Boolean = True
      Dim memo_riferimento_storni As List(Of Integer) = Nothing

      ' Holds the report title and the account name followed by blank lines. It is prefixed only
      ' to the first section title and cleared right after, so this heading is written once.
      Dim fileout As String = "Estratto conto rettificato completo" & vbNewLine & funzioni_generali.CalcolaNomeStampa(m_conto_banca, False) & vbNewLine & vbNewLine & vbNewLine
      'Estrazione del nome del file di testo su cui salvare il reportage
      SaveFileDialog.Filter = "File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
      SaveFileDialog.FilterIndex = 1
      SaveFileDialog.RestoreDirectory = True
      SaveFileDialog.FileName = ""
      ' Cancelling the dialog leaves before the cursor changes or any file is touched.
      If SaveFileDialog.ShowDialog() <> forms.DialogResult.OK Then
         Exit Sub
      End If
      Dim nome_file As String = SaveFileDialog.FileName

      'Cancellazione del file esistente (eventuale)
      Try
         ' The old file is removed before any section is appended. Any exception from the check or
         ' the delete is swallowed, and writing goes ahead anyway.
         If My.Computer.FileSystem.FileExists(nome_file) Then
            My.Computer.FileSystem.DeleteFile(nome_file)
         End If
      Catch
      End Try

      Abilita_cursore_attesa()

      'Ricostruisce l'estratto per ogni trimestre disponibile
      For Each item_trimestre As dati_trimestre In listaTrimestri
         m_tipo_valuta = item_trimestre.tipo_valuta  'serve per disegnare le linee intere

         'Disegna il resoconto rettificato
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Movimenti_Complessivi(tempGrd, item_trimestre.tipo_valuta, item_trimestre.anno, item_trimestre.quarto, item_trimestre.anno, item_trimestre.quarto)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, fileout & "Conto movimenti " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         fileout = ""
         ' Every section is followed by this check. A write failure ends the loop with
         ' conto_riuscito False, and the summary block below is then skipped.
         If Not conto_riuscito Then Exit For

         'Disegna il resoconto scalare sui giorni
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Scalare_Trimestre(tempGrd, item_trimestre.tipo_valuta, item_trimestre)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Conto scalare " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For

         'Disegna le competenze creditorie complessive (per trimestre)
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.tasso_credito)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Interessi creditori " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For

         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.tasso_debito)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Interessi debitori " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For

         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, tipo_competenza.CMS)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Comm. max scoperto " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For

         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Competenze(tempGrd, item_trimestre, -1)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Riassunto competenze " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For

         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Rimesse_Solutorie(tempGrd, item_trimestre.tipo_valuta, memo_riferimento_storni, item_trimestre.anno, item_trimestre.quarto)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Rimesse solutorie " & item_trimestre.quarto.ToString & "-" & item_trimestre.anno.ToString)
         memo_riferimento_storni = Nothing
         tempGrd = Nothing
         If Not conto_riuscito Then Exit For
      Next

      ' Reached with True either when every quarter was written or when there were no quarters at
      ' all.
      If conto_riuscito Then
         'Disegna le capitalizzazioni totali
         m_tipo_valuta = VALUTA_EURO     'serve per disegnare le linee intere
         tempGrd = New forms.DataGridView
         m_ricalcolatore.Aggiorna_Griglia_Sintesi_Capitalizzazioni(tempGrd, VALUTA_EURO, 1900, 1, 2100, 4)
         conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Riepilogo capitalizzazioni (sintesi)")
         tempGrd = Nothing

         'Disegna il confronto degli interessi creditori
         If Not conto_riuscito Then GoTo uscita
         tempGrd = New forms.DataGridView
         Dim msg As MsgBoxResult = MsgBoxResult.Yes
         ' Uses the same prompt and calculation rule as Stampa_Riepilogo. Here a declined or
         ' failed calculation simply omits the comparison without marking the save as failed.
         If Not m_calcolatore_banca.IsCalcolato OrElse m_calcolatore_banca.IsCalcolatoEnucleato Then
            'L'utente è invitato ad eseguire la valutazione bancaria che prevede il calcolo dei creditori solo se questo non è già stato eseguito
            Ripristina_cursore()    'MsgBox non verrà visualizzato in caso di cursore di attesa
            msg = MsgBox("Per inserire nel riepilogo anche il confronto degli interessi creditori è necessario effettuare ora il calcolo bancario. Vuoi procedere?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, stringhe_messaggi.MSG0x0000)
            Abilita_cursore_attesa()
            If msg = MsgBoxResult.Yes Then
               If m_calcolatore_banca.calcolo_bancario(True, False, Nothing) Then
                  'Forza il refresh della visualizzazione dell'estratto conto col nuovo calcolo eseguito
                  msg = MsgBoxResult.Yes
               Else
                  'Il calcolatore bancario non ha eseguto il calcolo creditori
                  msg = MsgBoxResult.No
               End If
            End If
         End If
         If msg = MsgBoxResult.Yes Then 'Disegna la tabella
            m_ricalcolatore.Aggiorna_Griglia_Confronto_Creditori(tempGrd, VALUTA_EURO, m_calcolatore_banca.dettagli_creditori, m_calcolatore_banca.credito_imposta, 1900, 1, 2100, 4)
            conto_riuscito = AppendDatagridToFile(nome_file, tempGrd, False, "Confronto interessi creditori")
            tempGrd = Nothing
            ' The error box below then reports the failure for this last section too.
            If Not conto_riuscito Then GoTo uscita
         Else
            'Rilascia l'oggetto tempGrd senza salvare nulla su file
            tempGrd = Nothing
         End If

      End If

' Every path of the save ends here. The cursor is restored before any error box is shown.
uscita:
      Ripristina_cursore()

      ' Shown only when some append returned False. Declining the bank calculation does not count
      ' as a failure.
      If Not conto_riuscito Then
         MsgBox("Il salvataggio su file di testo dell'estratto conto rettificato completo non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
      End If
   End Sub

   Private Sub InviaAStampanteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InviaAStampanteToolStripMenuItem.Click
      ' Also reachable from other code, since Stampa_Riepilogo is Friend.
      Stampa_Riepilogo()
   End Sub

   Private Sub SalvaSuFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalvaSuFileToolStripMenuItem.Click
      Salva_Riepilogo()
   End Sub

   ''' <summary>
   ''' Formats whichever grid tempGrd currently references. It delegates to calcolatore_banca with
   ''' the currency set just before that grid was filled.
   ''' </summary>
   Private Sub tempGrd_CellFormatting(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles tempGrd.CellFormatting
      calcolatore_banca.DataGrid_CellFormatting(tempGrd, m_tipo_valuta, sender, e)
   End Sub

   ''' <summary>
   ''' Forwards mouse entry on the current temporary grid with the same currency. Tooltip handling
   ''' is left to calcolatore_banca.
   ''' </summary>
   Private Sub tempGrd_CellMouseEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tempGrd.CellMouseEnter
      calcolatore_banca.DataGrid_CellMouseEnter(tempGrd, m_tipo_valuta, sender, e)
   End Sub

   ''' <summary>
   ''' Refreshes the Tools menu each time it opens. The enucleated item is enabled only when
   ''' m_TIPO_LICENZA is neither 0 nor 1, and the full statement item only after m_ricalcolatore has
   ''' computed.
   ''' </summary>
   Private Sub MenuItemStrumenti_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemStrumenti.DropDownOpened
      MenuItemBancaEnucleato.Enabled = ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
      EstrattoCompletoMenuItem.Enabled = m_ricalcolatore.IsCalcolato
      ' Without a bank calculation, the enucleated check mark keeps whatever state it had before.
      If m_calcolatore_banca.IsCalcolato Then
         MenuItemBancaEnucleato.Checked = m_calcolatore_banca.IsCalcolatoEnucleato
      End If
      ToolStripMenuDescrText.Checked = EDITING_DESCRIZIONE_TEXT
   End Sub

   ''' <summary>
   ''' Changing the enucleated mode drops the current bank calculation. Both report routines will
   ''' therefore prompt again before drawing the creditor comparison.
   ''' </summary>
   Private Sub MenuItemBancaEnucleato_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemBancaEnucleato.Click
      m_calcolatore_banca.IsCalcolato = False
      ' The recalculation is invalidated only when its parameters have ricalcolo_ex_sentenza set.
      ' Its IsCalcolato then turns False, which disables EstrattoCompletoMenuItem at the next
      ' Tools menu opening.
      If m_ricalcolatore.IsCalcolato AndAlso m_ricalcolatore.parametri.ricalcolo_ex_sentenza Then
         'invalida i dati sul calcolo attuale
         m_ricalcolatore.IsCalcolato = False
      End If
   End Sub

   Private Sub ToolStripMenuDescrText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuDescrText.Click
      ' Only the flag changes here; the check mark follows it when the Tools menu next opens.
      EDITING_DESCRIZIONE_TEXT = Not EDITING_DESCRIZIONE_TEXT
   End Sub

#End Region

#Region "Gestione dei tassi d'interesse storici"

   ''' <summary>
   ''' Once MESSAGGIO_DATI_STORICI is True, no historical data handler in this form shows the
   ''' permanence warning again, so it appears at most once across all eight items.
   ''' </summary>
   Private Sub TassoLegaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TassoLegaleToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      ' All three rate files lead to the same reload. The result of Carica_tassi_bot_legali
      ' decides whether the legal and BOT rates stay enabled.
      If Visualizza_file(Application.StartupPath & "\Dati storici\tassi_LEGALI.txt", True) Then    'verrà caricato il file modificato
         TASSI_BOT_LEGALI_ABILITATI = Carica_tassi_bot_legali()
      End If
   End Sub

   Private Sub TassoBOTACreditoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TassoBOTACreditoToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\tassi_BOT_CREDITO.txt", True) Then    'verrà caricato il file modificato
         TASSI_BOT_LEGALI_ABILITATI = Carica_tassi_bot_legali()
      End If
   End Sub

   Private Sub TassoBOTADebitoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TassoBOTADebitoToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\tassi_BOT_DEBITO.txt", True) Then    'verrà caricato il file modificato
         TASSI_BOT_LEGALI_ABILITATI = Carica_tassi_bot_legali()
      End If
   End Sub

#End Region

#Region "Gestione delle soglie d'usura"

   ''' <summary>
   ''' The flag turns True only if Carica_soglie_usura succeeds and m_TIPO_LICENZA is neither 0 nor
   ''' 1. And does not short-circuit, so the thresholds are reloaded even when the licence check
   ''' fails.
   ''' </summary>
   Private Sub SogliaUsuraContiOrdinariToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SogliaUsuraContiOrdinariToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\soglie_ORDINARI.txt", True) Then    'verrà caricato il file modificato
         m_FLAG_ABILITAZIONE_USURA = Carica_soglie_usura() And ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
         ' Usura_Button follows the flag, so a failed reload disables it immediately.
         Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
      End If

   End Sub

   ''' <summary>
   ''' Same warning, edit and reload flow as the ordinary thresholds, applied to
   ''' soglie_ORD_NON_AFFIDATI.txt.
   ''' </summary>
   Private Sub SogliaUsuraCordNonAffidatiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SogliaUsuraCordNonAffidatiToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\soglie_ORD_NON_AFFIDATI.txt", True) Then    'verrà caricato il file modificato
         m_FLAG_ABILITAZIONE_USURA = Carica_soglie_usura() And ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
         Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
      End If

   End Sub

   ''' <summary>
   ''' Same flow for the advances thresholds file. Every threshold file triggers the full
   ''' Carica_soglie_usura reload.
   ''' </summary>
   Private Sub SogliaUsuraContiAnticipiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SogliaUsuraContiAnticipiToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\soglie_ANTICIPI.txt", True) Then    'verrà caricato il file modificato
         m_FLAG_ABILITAZIONE_USURA = Carica_soglie_usura() And ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
         Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
      End If

   End Sub

   ''' <summary>
   ''' TEGM files go through the same threshold reload and licence check as the usury threshold
   ''' files.
   ''' </summary>
   Private Sub SoglieTEGMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoglieTEGMToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\TEGM_ORDINARI.txt", True) Then    'verrà caricato il file modificato
         m_FLAG_ABILITAZIONE_USURA = Carica_soglie_usura() And ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
         Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
      End If

   End Sub

   ''' <summary>
   ''' Same flow for TEGM_ORD_NON_AFFIDATI.txt, with Usura_Button again following the recomputed
   ''' flag.
   ''' </summary>
   Private Sub TEGMCordNonAffidatiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TEGMCordNonAffidatiToolStripMenuItem.Click
      If Not MESSAGGIO_DATI_STORICI Then
         MsgBox("Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
         MESSAGGIO_DATI_STORICI = True
      End If
      If Visualizza_file(Application.StartupPath & "\Dati storici\TEGM_ORD_NON_AFFIDATI.txt", True) Then    'verrà caricato il file modificato
         m_FLAG_ABILITAZIONE_USURA = Carica_soglie_usura() And ((m_TIPO_LICENZA <> 0) And (m_TIPO_LICENZA <> 1))
         Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
      End If

   End Sub
#End Region

#Region " Codice generato da Progettazione Windows Form "

#End Region
End Class
