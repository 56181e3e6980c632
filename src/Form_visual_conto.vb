''' <summary>
''' Read-only view of a whole account: movements, daily balance ledger and fee elements, each shown
''' through its own manager object bound to m_conto.
''' </summary>
Public Class Form_visual_conto

    'variabili-oggetto che gestiscono il comportamento dei datagrid, dei textbox e delle date

    Private m_conto As dati_conto
    Private m_movimenti_datagrid As gestore_movimenti_datagrid
    Private m_scalare_datagrid As gestore_scalare_datagrid 'per conti di tipo diverso dal generico 
    Private m_tassi_debito_datagrid As gestore_competenze_datagrid
    Private m_tassi_credito_datagrid As gestore_competenze_datagrid
    Private m_CMS_datagrid As gestore_competenze_datagrid
    Private m_cartacee_datagrid As gestore_competenze_cartacee_datagrid

    Private m_iniziale_TextBox As gestore_valuta_TextBox
    Private m_finale_TextBox As gestore_valuta_TextBox
    Private m_postergati_TextBox As gestore_valuta_TextBox

    ''' <summary>
    ''' Load and Aggiorna_controlli read m_conto, so lconto must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal lconto As dati_conto)

        MyBase.New()

        m_conto = lconto

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Label9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Form_conto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Visualizzazione dati conto complessivo" + funzioni_generali.CalcolaNomeIntestazione(True)

        m_movimenti_datagrid = New gestore_movimenti_datagrid(movimenti_DataGrid)

        m_scalare_datagrid = New gestore_scalare_datagrid(scalare_DataGrid)

        m_tassi_debito_datagrid = New gestore_competenze_datagrid(Me.tassi_debito_DataGrid, tipo_competenza.tasso_debito)

        m_tassi_credito_datagrid = New gestore_competenze_datagrid(Me.tassi_credito_DataGrid, tipo_competenza.tasso_credito)

        m_CMS_datagrid = New gestore_competenze_datagrid(Me.CMS_DataGrid, tipo_competenza.CMS)

        m_cartacee_datagrid = New gestore_competenze_cartacee_datagrid(Me.cartacee_DataGrid, Nothing, Nothing)

        m_iniziale_TextBox = New gestore_valuta_TextBox(iniziale_TextBox, inizialeToolTip)

        m_finale_TextBox = New gestore_valuta_TextBox(finale_TextBox, inizialeToolTip)

        m_postergati_TextBox = New gestore_valuta_TextBox(postergati_TextBox, postergatiToolTip)

        funzioni_generali.SetNotaTooltip(NomeConto_Label)

        ' Runs only after all the managers above exist, since it calls Bind and Use on each of
        ' them.
        Aggiorna_controlli()

        'inizialmente i tabs risultano nascosti: conviene mostrarli tutti almeno una volta affinché i datagrid vi vengano contenuti. 
        'Nel fare si evidenzia un comportamento particolare dei tabs in windows XP con stili visuali abilitati: se si parte da una scheda normale (ad es le competenze) si forziano le dimensioni uguali a tutti i tabs e la visualizzazione in 2 file affiancati; 
        'Nel caso in cui si parta da scalare (prima scheda) le schede vengono visualizzate su 2 file non affiancate e della stessa larghezza della scheda contenente più testo (ovvero competenze). Per questi motivi arrivo alla scheda competenze attraverso la scheda scalare
        '******Devo lasciare selezionata una scheda normale (quella dei movimenti) o il comportamento appena descritto diventa visibile anche in seguito.

        TabControl.SelectedTab = TabControl.TabPages("scalare_TabPage")

        ' Movimenti must be the tab left selected last; passing through scalare first avoids the
        ' XP tab layout described above.
        TabControl.SelectedTab = TabControl.TabPages("movimenti_TabPage")

        'aggiorno le colonne dei datagrids
        funzioni_generali.RefreshDatagrids(Me, True)

        'Faccio in modo che la scheda iniziale sia quella dei movimenti: ottengo questo risultato scambiando di volta l'ordine delle schede o facendo il focus su un elemento del datagrid

        dummy_Button.Select()

    End Sub

    ''' <summary>
    ''' The parent's reference is reset first, then every manager is dropped.
    ''' </summary>
    Private Sub Form_conto_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'azzero il riferimento al form in Form_principale
        Dim parente As Form_principale = TryCast(Me.Owner, Form_principale)
        ' The owner must be a Form_principale; TryCast gives Nothing for any other owner and this
        ' call then throws.
        parente.reset_visual_conto()

        'distruggo gli oggetti gestori di datagrid
        m_movimenti_datagrid = Nothing
        m_scalare_datagrid = Nothing
        m_tassi_debito_datagrid = Nothing
        m_tassi_credito_datagrid = Nothing
        m_CMS_datagrid = Nothing
        m_cartacee_datagrid = Nothing


        'distruggo gli oggetti gestori di textboxes
        m_iniziale_TextBox = Nothing
        m_finale_TextBox = Nothing
        m_postergati_TextBox = Nothing

    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves only the tab in view. The choice of file is left to each manager's Save through
    ''' SaveFileDialog.
    ''' </summary>
    Private Sub Salva_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salva_Button.Click

        'serve per salvare su file solo le parti visibili e consistenti del progetto attraverso i metodi di gestore

        Dim risp As Integer = MsgBox("ATTENZIONE: con questa operazione vengono salvati su file separato unicamente i dati visualizzati in questa scheda (" + TabControl.SelectedTab.Text + ")." + vbCrLf + "Per il salvataggio di tutti i dati di progetto, relativi all’intero periodo caricato, è necessario cliccare su OK (per tornare alla schermata principale) e quindi su SALVA PROGETTO." + vbCrLf + vbCrLf + "Vuoi proseguire?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
        ' Only No aborts; any other answer goes on to save.
        If risp = MsgBoxResult.No Then

            Exit Sub

        End If
        'salvo il datagrid

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then


            If Not m_scalare_datagrid.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati del conto scalare non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            End If

        End If

        If TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then


            If Not m_movimenti_datagrid.Save(SaveFileDialog, CType(-1, DialogResult)) Then
                MsgBox("Il salvataggio dei dati del conto movimenti non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
            End If

        End If

        If TabControl.SelectedTab Is TabControl.TabPages("competenze_TabPage") Then


            Dim ultimaRigaScritta As String

            ultimaRigaScritta = Nothing

            ' The four sections are written in this order, each between its own start and end
            ' markers. Only the first call gets the dialog; the later ones get Nothing and True
            ' and share ultimaRigaScritta, which starts as Nothing. If any call fails, the
            ' sections after it are not written.
            If m_tassi_credito_datagrid.Save(Me.SaveFileDialog, ultimaRigaScritta, "INIZIO_INTERESSI_CREDITORI", "FINE_INTERESSI_CREDITORI", False) Then

                If Not m_tassi_debito_datagrid.Save(Nothing, ultimaRigaScritta, "INIZIO_INTERESSI_DEBITORI", "FINE_INTERESSI_DEBITORI", True) Then

                    GoTo msg
                End If

                If Not m_CMS_datagrid.Save(Nothing, ultimaRigaScritta, "INIZIO_CMS", "FINE_CMS", True) Then

                    GoTo msg
                End If

                If Not m_cartacee_datagrid.Save(Nothing, ultimaRigaScritta, "INIZIO_COMPETENZE_CARTACEE", "FINE_COMPETENZE_CARTACEE", True) Then

                    GoTo msg
                End If

            Else

' Reached both through the Else branch and through every GoTo msg above, so one message covers a
' failure in any of the four sections.
msg:            MsgBox("Il salvataggio dei dati delle competenze non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Save and print buttons are relabelled for the tab in view and hidden for any other tab. Only
    ''' the grids on the new tab have their columns refreshed.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged


        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then

            Salva_Button.Visible = True
            Salva_Button.Text = "Salva scalare"

            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa scalare"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then
            Salva_Button.Visible = True
            Salva_Button.Text = "Salva movimenti"

            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa movimenti"
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("competenze_TabPage") Then

            Salva_Button.Visible = True
            Salva_Button.Text = "Salva competenze"

            stampa_Button.Visible = True
            stampa_Button.Text = "Stampa competenze"
        Else

            Salva_Button.Visible = False

            stampa_Button.Visible = False
        End If

        'aggiorno le colonne del datagrid selezionato
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then

            funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then

            funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("competenze_TabPage") Then

            funzioni_generali.RefreshDatagrids(tassi_credito_DataGrid, False)
            funzioni_generali.RefreshDatagrids(tassi_debito_DataGrid, False)
            funzioni_generali.RefreshDatagrids(CMS_DataGrid, False)
            funzioni_generali.RefreshDatagrids(cartacee_DataGrid, False)

        End If

    End Sub

    ''' <summary>
    ''' The fee tab has four grids, so they are copied in this order into one temporary grid that is
    ''' printed as a single document.
    ''' </summary>
    Private Sub stampa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stampa_Button.Click

        'stampo il datagrid

        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then

            funzioni_generali.PrintDataGrid(scalare_DataGrid, "Riepilogo inserimento dati", "Conto scalare complessivo", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then

            funzioni_generali.PrintDataGrid(movimenti_DataGrid, "Riepilogo inserimento dati", "Movimenti complessivi", m_conto, True)

        ElseIf TabControl.SelectedTab Is TabControl.TabPages("competenze_TabPage") Then

            'appendo al datagrid delle competenze tutti i datagrid necessari come testate. con append mi riferisco al fatto che in realtà non creo un nuovo grid della dimensione dell'intero documento e ci aggiungo i datagrids oggetto della stampa ma copio ciascuno in una porzione libera dell'unico grooup datagrid di destinazione

            Dim dg As New DataGridView


            funzioni_generali.AppendDatagrid(dg, tassi_credito_DataGrid, True, "Tassi a credito", True)

            funzioni_generali.AppendDatagrid(dg, tassi_debito_DataGrid, True, "Tassi a debito", False)

            funzioni_generali.AppendDatagrid(dg, CMS_DataGrid, True, "Commissioni massimo scoperto", False)

            funzioni_generali.AppendDatagrid(dg, cartacee_DataGrid, True, "Riassunto competenze", False)

            funzioni_generali.PrintDataGrid(dg, "Riepilogo inserimento dati", "Elementi competenze", m_conto, True)

            ' The combined grid is used only for this print.
            dg = Nothing

        End If

    End Sub


    ''' <summary>
    ''' Binds every manager to m_conto and fills labels and boxes. The managers must already be
    ''' created, and m_conto's last update year and quarter give the dates shown.
    ''' </summary>
    Private Sub Aggiorna_controlli()

        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(variabili_globali.DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa

        m_movimenti_datagrid.Bind(m_conto)
        m_scalare_datagrid.Bind(m_conto)
        m_tassi_debito_datagrid.Bind(m_conto)
        m_tassi_credito_datagrid.Bind(m_conto)
        m_CMS_datagrid.Bind(m_conto)
        m_cartacee_datagrid.Bind(m_conto)

        ' The tab control stays hidden while every grid and box is bound and filled, and is shown
        ' again at the end.
        TabControl.Hide()

        postergati_Label.Text = "Valuta postergata al " + dati_trimestre.data_fine_solare(m_conto.anno_ultimo_aggiornamento, m_conto.quarto_ultimo_aggiornamento).ToString(variabili_globali.DTFI.ShortDatePattern)
        m_postergati_TextBox.Bind(VALUTA_EURO, True)
        m_postergati_TextBox.value = m_conto.postergati_scalare

        m_scalare_datagrid.Use(False)

        iniziale_Label.Text = "Saldo iniziale"

        If m_conto.lista_scalare.Count > 0 Then


            ' The initial balance is dated the day before the first value date, e.g. a first
            ' valuta of 01/04 gives "Saldo iniziale al 31/03". With an empty lista_scalare the
            ' label keeps no date.
            iniziale_Label.Text = iniziale_Label.Text + " al " + DateAdd(DateInterval.Day, -1, m_conto.lista_scalare.Item(0).valuta).ToString(variabili_globali.DTFI.ShortDatePattern)

        End If

        m_iniziale_TextBox.Bind(VALUTA_EURO, True)
        ' The initial balance is always shown as 0, not taken from m_conto.
        m_iniziale_TextBox.value = 0

        ' The final balance is shown only for a consistent account; otherwise its label and box
        ' are hidden and the warning label explains why.
        If m_conto.IsConsistente Then

            inconsistenteLabel.Visible = False
            finale_Label.Visible = True
            finale_Label.Text = "Saldo finale al " + dati_trimestre.data_fine_solare(m_conto.anno_ultimo_aggiornamento, m_conto.quarto_ultimo_aggiornamento).ToString(variabili_globali.DTFI.ShortDatePattern)

            m_finale_TextBox.Show()
            m_finale_TextBox.Bind(VALUTA_EURO, True)
            m_finale_TextBox.value = m_conto.saldo_finale_movimenti

        Else
            inconsistenteLabel.Visible = True
            inconsistenteLabel.Text = "Alcuni campi non sono visibili poiché il conto non è stato aggiornato con i dati dei trimestri inseriti."
            finale_Label.Visible = False
            m_finale_TextBox.Hide()

        End If

        m_movimenti_datagrid.Use()
        ' Read after Use, so the count reflects the rows just loaded.
        numMovimenti_TextBox.Text = m_movimenti_datagrid.numero_righe.ToString

        m_tassi_debito_datagrid.Use(Nothing, 1)

        m_tassi_credito_datagrid.Use(Nothing, 1)

        m_CMS_datagrid.Use(Nothing, 1)

        m_cartacee_datagrid.Use()

        TabControl.Show()

        'aggiorno le colonne dei datagrids
        If TabControl.SelectedTab Is TabControl.TabPages("scalare_TabPage") Then

            funzioni_generali.RefreshDatagrids(scalare_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("movimenti_TabPage") Then

            funzioni_generali.RefreshDatagrids(movimenti_DataGrid, False)
        ElseIf TabControl.SelectedTab Is TabControl.TabPages("competenze_TabPage") Then

            funzioni_generali.RefreshDatagrids(tassi_credito_DataGrid, False)
            funzioni_generali.RefreshDatagrids(tassi_debito_DataGrid, False)
            funzioni_generali.RefreshDatagrids(CMS_DataGrid, False)
            funzioni_generali.RefreshDatagrids(cartacee_DataGrid, False)

        End If

    End Sub

    Private Sub NomeConto_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick

        ' The note is edited modally on the same dati_conto object, and the dialog is disposed
        ' once it closes.
        Dim f As New Form_nota_conto(Me.m_conto)
        f.ShowDialog()
        f.Dispose()

    End Sub

End Class
