Imports System.Globalization
Imports System.IO

Partial Public Class dati_trimestre
  Implements IDisposable

#Region "STATI INTERNI"
  'flag che indica se l'oggetto è stato distrutto
  Protected disposed As Boolean

  '"chiave primaria" del trimestre:
  'quarto ed anno
  Private m_quarto As Byte
  Private m_anno As Integer

  'valuta dei dati memorizzati:
  'lira o euro?
  Private m_tipo_valuta As Byte

  'controlla se sono inserite delle liste dati valide
#End Region

#Region "DATI ARCHIVIATI"
  ''' <summary>
  ''' IsEmpty is True only when neither the movement nor the scalare data are valid.
  ''' </summary>
  Private m_dati_scalare_valid As Boolean
  Private m_dati_movimenti_valid As Boolean

  'tipo di inserimento del conto (scalare - 1/movimenti - 0)
  Private m_tipo_inserimento As Byte

  'aliquota fiscale considerata
  '(da applicare ai guadagni del cliente nel caso di ricalcolo a usura)
  Private m_aliquota_fiscale As Double
  'spese non ricalcolabili (spese notarili e di registrazione)
  Private m_spese_no_ricalcolo As Long
  'spese trimestrali considerate in occasione di verifica usura
  'solo con lo scopo puramente informativo
  'non saranno inserite in contabilità e non saranno conteggiate nel dovuto (se non per eventuale storno)
  Private m_spese_usura As Long
  'tipo aggiunge/storna spese usura sul dovuto
  'solo con lo scopo puramente informativo
  'non saranno inserite in contabilità e non saranno conteggiate nel dovuto (se non per eventuale storno)
  Private m_aggiungi_spese_usura As Boolean
#End Region

#Region "BINDING DI DATI ELABORABILI"
  'dati
  '(modificabile SOLO da finestra_movimenti_trimestrali / alvaVik_main)
  Private m_lista_scalare As List(Of riga_scalare)
  Private m_lista_movimenti As List(Of riga_movimenti)

  'BindingList per collegare i dati ad una DataGrid
  Private m_scalare_bindingList As MyBindingList(Of riga_scalare)
  Private m_movimenti_bindingList As MyBindingList(Of riga_movimenti)
#End Region

#Region "COSTI E RICAVI"
  'movimenti cartacei con duplicazione delle competenze
  'vengono inseriti
  'direttamente dall'utente in modo automatico
  'e non sono elaborati dal programma
  'ma semplicemente visualizzati per un controllo incrociato
  Private m_lista_competenze_cartacee As List(Of riga_movimenti)

  'liste di condizioni per il calcolo automatico delle competenze
  Private m_lista_tassi_debito As List(Of riga_condizioni_competenza)
  Private m_lista_tassi_credito As List(Of riga_condizioni_competenza)
  Private m_lista_CMS As List(Of riga_condizioni_competenza)

  'BindingLists per collegare i dati ad una DataGrid
  Private m_tassi_debito_bindingList As MyBindingList(Of riga_condizioni_competenza)
  Private m_tassi_credito_bindingList As MyBindingList(Of riga_condizioni_competenza)
  Private m_CMS_bindingList As MyBindingList(Of riga_condizioni_competenza)
  Private m_competenze_cartacee_bindingList As MyBindingList(Of riga_movimenti)
#End Region

#Region "RIMESSA IN DEPOSITO TRIMESTRALE"
  'conto consistente (elaborato)
  '(modificabile solo da: CommittDa..., Flush... e Load)
  Private m_consistente As Boolean
  ''' <summary>
  ''' Opening balance added to the movement sum to give saldo_finale_movimenti.
  ''' </summary>
  Private m_saldo_iniziale_movimenti As Long
  ''' <summary>
  ''' Sum of the movements with valuta after the solar quarter end, in the quarter's currency.
  ''' </summary>
  Private m_postergati_scalare As Long
  Private m_saldo_finale_movimenti As Long
  Private m_residui_scalare As List(Of riga_scalare) 'residuo dal conto precedente, vis. solo in "calcolo da txt"
  Private m_residui_bindingList As MyBindingList(Of riga_scalare) 'residuo dal conto precedente, vis. solo in "calcolo da txt"

  'rimessa in deposito trimestrale
  Private m_tipo_data_operazione_scalare As tipo_data_scalare 'la data può essere: data valuta, inizio trimestre, centro trimestre, data specifica
  Private m_data_specifica_operazione_scalare As DateTime 'data dell'operazione quando m_tipo_data_operazione_scalare = "data_specifica"
  Private m_data_disponibilità_scalare As Byte '0 = data della rimessa ---- 1 = data valuta
  Private m_tipo_rimessa_scalare As tipo_rimessa 'tipo di rimessa degentro e fuori sconfinamento
  '(solo rimessa e non capitalizzazione)
  '0 = non rimettere in deposito - 1 = rimetti in deposito
  '2 = rimetti in deposito solo saldo positivo (deposito più recente stessa valuta)
  '3 = rimetti in deposito solo saldo negativo (primo addebito banca)

  'rettifiche coincidenti
  '0 = sono sostituite, se cade su fine trimestre
  '1 = si sommano
  Private m_tipo_rettifiche_coincidenti As Byte
#End Region

#Region "LIQUIDAZIONE ANTERGATA"
  ''' <summary>
  ''' Values of tipo_rettifiche_coincidenti: 0 replaces, 1 adds.
  ''' </summary>
  Public Const AGGIUNTA_RETTIFICHE_SOSTITUTIVE As Byte = 0
  Public Const AGGIUNTA_RETTIFICHE_ADDIVITIVE As Byte = 1

  'liquidazione antergata trimestrale
  Private m_liquidazione_debitori As tipo_liquidazione_antergata
  Private m_liquidazione_creditori As tipo_liquidazione_antergata
  Private m_liquidazione_CMS As tipo_liquidazione_antergata

  'saldi usati per il calcolo del CMS
  Private m_saldi_CMS As tipo_saldi_CMS
#End Region

#Region "COMPETENZE ELABORATE AUTOMATICAMENTE"
  '---------------------------------
  '----- CALCOLO IN PARTITA BANCA -------
  '---------------------------------
  'liste di competenze (non eventualmente corrette in ricalcolo da usura)
  Private m_lista_competenze_calcolo_banca As List(Of dati_competenze)
  'competenze calcolo banca (globali)
  Private m_competenza_globale_DebCMS_calcolo_banca As dati_competenze
  Private m_competenza_globale_Cred_calcolo_banca As dati_competenze

  'spese calcolate durante il calcolo partita bancaria
  Public spese_intra_calcolo_banca As Long 'spese intratrimestrali dovute al cliente (aggiunte al dovuto globale)
  Public spese_extra_calcolo_banca As Long 'spese extratrimestrali dovute dal ciliente (aggiunte scalare negativa della rimessa)
  Private m_dati_usura_calcolo_banca As dati_usura

  'validità liste di competenze calcolate
  Private m_competenze_calcolo_banca_valide As Boolean

  '---------------------------------
  '----- RICALCOLO DA USURA -------
  '---------------------------------
  'liste di competenze modificabili (dopo ricalcolo da usura)
  Private m_lista_competenze_ricalcolo As List(Of dati_competenze)

  'competenze ricalcolo banca (globali)
  Private m_competenza_globale_Deb_ricalcolo As dati_competenze
  Private m_competenza_globale_CMS_ricalcolo As dati_competenze
  Private m_competenza_globale_Cred_ricalcolo As dati_competenze

  'dati usura trimestrali
  Private m_dati_usura_ricalcolo As dati_usura

  'validità e liste di competenze modificate (ricalcolate da usura)
  Private m_competenze_ricalcolo_valide As Boolean
#End Region

#Region "PROPRIETA' ESPOSTE"
  '"chiave primaria" del trimestre:
  'quarto ed anno
  Public ReadOnly Property quarto() As Byte
    Get
      Return m_quarto
    End Get
  End Property
  Public ReadOnly Property anno() As Integer
    Get
      Return m_anno
    End Get
  End Property

  'valuta dei dati memorizzati:
  'lira o euro?
  Public ReadOnly Property tipo_valuta() As Byte
    Get
      ' 0 means lire held as whole units, 1 means euro held in millionths; CambiaValuta flips
      ' between them.
      Return m_tipo_valuta
    End Get
  End Property

  Public ReadOnly Property IsEmpty() As Boolean
    Get
      Return Not (m_dati_movimenti_valid Or m_dati_scalare_valid)
    End Get
  End Property

  '----- PROPRIETA' DEI DATI INSERITI -----
  Public ReadOnly Property lista_scalare() As List(Of riga_scalare)
    Get
      Return m_lista_scalare
    End Get
  End Property
  Public ReadOnly Property lista_movimenti() As List(Of riga_movimenti)
    Get
      Return m_lista_movimenti
    End Get
  End Property

  Public ReadOnly Property lista_tassi_debito() As List(Of riga_condizioni_competenza)
    Get
      Return m_lista_tassi_debito
    End Get
  End Property
  Public ReadOnly Property lista_tassi_credito() As List(Of riga_condizioni_competenza)
    Get
      Return m_lista_tassi_credito
    End Get
  End Property
  Public ReadOnly Property lista_CMS() As List(Of riga_condizioni_competenza)
    Get
      Return m_lista_CMS
    End Get
  End Property
  Public ReadOnly Property lista_competenze_cartacee() As List(Of riga_movimenti)
    Get
      Return m_lista_competenze_cartacee
    End Get
  End Property

  Public ReadOnly Property aliquota_fiscale() As Double
    Get
      Return m_aliquota_fiscale
    End Get
  End Property
  Public ReadOnly Property spese_no_ricalcolo() As Long
    Get
      Return m_spese_no_ricalcolo
    End Get
  End Property
  Public ReadOnly Property spese_usura() As Long
    Get
      Return m_spese_usura
    End Get
  End Property
  Public ReadOnly Property aggiungi_spese_usura() As Boolean
    Get
      Return m_aggiungi_spese_usura
    End Get
  End Property

  Public ReadOnly Property tipo_inserimento() As Byte
    Get
      Return m_tipo_inserimento
    End Get
  End Property
  Public Property saldo_iniziale_movimenti() As Long
    Get
      Return m_saldo_iniziale_movimenti
    End Get

    Set(ByVal Value As Long)
      m_saldo_iniziale_movimenti = Value
    End Set
  End Property
  Public ReadOnly Property postergati_scalare() As Long
    Get
      Return m_postergati_scalare
    End Get
  End Property

  Public ReadOnly Property tipo_data_operazione_scalare() As tipo_data_scalare
    Get
      Return m_tipo_data_operazione_scalare
    End Get
  End Property
  Public ReadOnly Property data_specifica_operazione_scalare() As DateTime
    Get
      Return m_data_specifica_operazione_scalare
    End Get
  End Property
  Public ReadOnly Property data_disponibilità_scalare() As Byte
    Get
      Return m_data_disponibilità_scalare
    End Get
  End Property
  Public ReadOnly Property tipo_rettifiche_coincidenti() As Byte
    Get
      Return m_tipo_rettifiche_coincidenti
    End Get
  End Property
  Public ReadOnly Property tipo_rimessa_scalare() As tipo_rimessa
    Get
      Return m_tipo_rimessa_scalare
    End Get
  End Property

  '----- PROPRIETA' DEI DATI ELABORATI CON SCALARE FISSO -----
  Public ReadOnly Property IsConsistente() As Boolean
    Get
      Return m_consistente
    End Get
  End Property
  Public ReadOnly Property saldo_finale_movimenti() As Long
    Get
      Return m_saldo_finale_movimenti
    End Get
  End Property
  Public ReadOnly Property residui_scalare() As List(Of riga_scalare)
    Get
      Return m_residui_scalare
    End Get
  End Property

  'verifica se il trimestre deve essere rimesso in consistenza con il conto
  Public Shared Function NecessitaAggiornamento(ByVal ltrimestre As dati_trimestre, _
                                                ByVal lconto As dati_conto) As Boolean
    ' And binds tighter than Or: an empty quarter never needs a refresh. Otherwise both the
    ' quarter and the account must be consistent.
    Return Not (ltrimestre.IsConsistente And lconto.IsConsistente() Or ltrimestre.IsEmpty)
  End Function

  '----- PROPRIETA' DEI COSTI E RICAVI ELABORATI -----
  Public Property competenze_calcolo_banca_valide() As Boolean
    Get
      ' Computed interest counts as valid only while the quarter is consistent. Any change that
      ' clears m_consistente hides it without clearing the flag.
      Return m_consistente And m_competenze_calcolo_banca_valide
    End Get

    Set(ByVal Value As Boolean)
      m_competenze_calcolo_banca_valide = Value
    End Set
  End Property
  Public ReadOnly Property lista_competenze_calcolo_banca() As List(Of dati_competenze)
    Get
      Return m_lista_competenze_calcolo_banca
    End Get
  End Property
  ''' <summary>
  ''' The list owns the added object: Reset_competenze_calcolo_banca disposes each entry.
  ''' </summary>
  Public Sub Aggiungi_competenze_calcolo_banca(ByVal l_competenze As dati_competenze)
    m_lista_competenze_calcolo_banca.Add(l_competenze)
  End Sub

  Public Property competenza_globale_DebCMS_calcolo_banca() As dati_competenze
    Get
      Return m_competenza_globale_DebCMS_calcolo_banca
    End Get

    Set(ByVal Value As dati_competenze)
      ' The setter takes ownership: the object held before is disposed. Callers must not keep
      ' using it, nor assign the instance already held.
      If Not IsNothing(m_competenza_globale_DebCMS_calcolo_banca) Then
        m_competenza_globale_DebCMS_calcolo_banca.Dispose()
        m_competenza_globale_DebCMS_calcolo_banca = Nothing
      End If
      m_competenza_globale_DebCMS_calcolo_banca = Value
    End Set
  End Property
  Public Property competenza_globale_Cred_calcolo_banca() As dati_competenze
    Get
      Return m_competenza_globale_Cred_calcolo_banca
    End Get

    Set(ByVal Value As dati_competenze)
      If Not IsNothing(m_competenza_globale_Cred_calcolo_banca) Then
        m_competenza_globale_Cred_calcolo_banca.Dispose()
        m_competenza_globale_Cred_calcolo_banca = Nothing
      End If
      m_competenza_globale_Cred_calcolo_banca = Value
    End Set
  End Property

  ''' <summary>
  ''' Disposes every computed interest object, zeroes the usury data and clears the validity flag.
  ''' Any stored reference to these objects is unusable afterwards.
  ''' </summary>
  Public Sub Reset_competenze_calcolo_banca()
    Dim l_competenza As dati_competenze

    'rilascia la lista delle competenze
    If m_lista_competenze_calcolo_banca.Count > 0 Then
      For Each l_competenza In m_lista_competenze_calcolo_banca
        l_competenza.Dispose()
      Next
    End If
    m_lista_competenze_calcolo_banca.Clear()

    'rilascia le competenze globali
    If Not IsNothing(m_competenza_globale_DebCMS_calcolo_banca) Then
      m_competenza_globale_DebCMS_calcolo_banca.Dispose()
      m_competenza_globale_DebCMS_calcolo_banca = Nothing
    End If
    If Not IsNothing(m_competenza_globale_Cred_calcolo_banca) Then
      m_competenza_globale_Cred_calcolo_banca.Dispose()
      m_competenza_globale_Cred_calcolo_banca = Nothing
    End If

    Azzera_dati_usura_calcolo_banca()
    m_competenze_calcolo_banca_valide = False
  End Sub

  Public ReadOnly Property dati_usura_calcolo_banca() As dati_usura
    Get
      Return m_dati_usura_calcolo_banca
    End Get
  End Property

  Public Sub Imposta_dati_usura_calcolo_banca(ByVal l_competenza As dati_competenze, _
                                              ByVal l_max_scoperto As Long, _
                                              ByVal l_tipo_valuta As Byte, _
                                     Optional ByVal l_aggiorna_spese As Boolean = False, _
                                     Optional ByVal l_spese As Long = 0L, _
                                     Optional ByVal l_altre_spese As Long = 0L)
    ' Stored usury data are first brought to the caller's currency, so the sums below add like to
    ' like.
    Aggiorna_valuta_dati_usura_calcolo_banca(l_tipo_valuta)

    'numeri e interessi debitori
    m_dati_usura_calcolo_banca.numeri_debitori = 0L
    If Not IsNothing(l_competenza.dettagli_debitori) Then
      m_dati_usura_calcolo_banca.numeri_debitori = l_competenza.dettagli_debitori.numeri_totali
      ' Numbers are replaced, but interest and CMS are added to what is already stored. Repeated
      ' calls sum them, and only Reset_competenze_calcolo_banca zeroes them.
      m_dati_usura_calcolo_banca.interessi_debitori = m_dati_usura_calcolo_banca.interessi_debitori + l_competenza.dettagli_debitori.interessi_competenza
    End If
    If Not IsNothing(l_competenza.dettagli_debitori_extra) Then
      m_dati_usura_calcolo_banca.numeri_debitori = m_dati_usura_calcolo_banca.numeri_debitori + l_competenza.dettagli_debitori_extra.numeri_totali
      m_dati_usura_calcolo_banca.interessi_debitori = m_dati_usura_calcolo_banca.interessi_debitori + l_competenza.dettagli_debitori_extra.interessi_competenza
    End If

    'massimo scoperto
    m_dati_usura_calcolo_banca.massimo_scoperto = l_max_scoperto

    'commissioni di massimo scoperto
    If Not IsNothing(l_competenza.dettagli_CMS) Then
      m_dati_usura_calcolo_banca.CMS = m_dati_usura_calcolo_banca.CMS + l_competenza.dettagli_CMS.interessi_competenza
    End If
    If Not IsNothing(l_competenza.dettagli_CMS_extra) Then
      m_dati_usura_calcolo_banca.CMS = m_dati_usura_calcolo_banca.CMS + l_competenza.dettagli_CMS_extra.interessi_competenza
    End If

    'spese
    If l_aggiorna_spese Then
      ' Expenses are the larger of l_spese and the two bank adjustments together. For example,
      ' l_spese 500 with adjustments 300 + 100 gives 500, and l_spese 300 gives 400. The
      ' adjustments must be set before this call.
      If l_spese - (m_dati_usura_calcolo_banca.rettifica_banca_interessi + m_dati_usura_calcolo_banca.rettifica_banca_CMS) > 0L Then
        m_dati_usura_calcolo_banca.spese = l_spese
      Else
        m_dati_usura_calcolo_banca.spese = m_dati_usura_calcolo_banca.rettifica_banca_interessi + m_dati_usura_calcolo_banca.rettifica_banca_CMS
      End If
      ' Zero or negative other expenses are stored as 0.
      If l_altre_spese > 0L Then
        m_dati_usura_calcolo_banca.altre_spese = l_altre_spese
      Else
        m_dati_usura_calcolo_banca.altre_spese = 0L
      End If
    End If

    m_dati_usura_calcolo_banca.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_calcolo_banca_rettifica_banca_interessi(ByVal l_rettifica_banca_interessi As Long, _
                                                                         ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_calcolo_banca(l_tipo_valuta)
    m_dati_usura_calcolo_banca.rettifica_banca_interessi = l_rettifica_banca_interessi
    m_dati_usura_calcolo_banca.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_calcolo_banca_rettifica_banca_CMS(ByVal l_rettifica_banca_CMS As Long, _
                                                                   ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_calcolo_banca(l_tipo_valuta)
    m_dati_usura_calcolo_banca.rettifica_banca_CMS = l_rettifica_banca_CMS
    m_dati_usura_calcolo_banca.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Aggiorna_valuta_dati_usura_calcolo_banca(ByVal l_tipo_valuta As Byte)
    ' Usury amounts are converted only when the stored currency differs from the requested one.
    ' Numbers and the maximum overdraft use riga_scalare's conversion, the amounts use
    ' riga_valori_competenza's. Asking for the same currency changes nothing.
    If m_dati_usura_calcolo_banca.tipo_valuta = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
      riga_scalare.Converti_Lira2Euro(m_dati_usura_calcolo_banca.numeri_debitori)
      riga_scalare.Converti_Lira2Euro(m_dati_usura_calcolo_banca.massimo_scoperto)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.interessi_debitori)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.spese)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.altre_spese)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.rettifica_banca_interessi)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.rettifica_banca_CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.rettifica_usura_interessi)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.rettifica_usura_CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_calcolo_banca.rettifica_usura_spese)
      m_dati_usura_calcolo_banca.tipo_valuta = VALUTA_EURO
    ElseIf m_dati_usura_calcolo_banca.tipo_valuta = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
      riga_scalare.Converti_Euro2Lira(m_dati_usura_calcolo_banca.numeri_debitori)
      riga_scalare.Converti_Euro2Lira(m_dati_usura_calcolo_banca.massimo_scoperto)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.interessi_debitori)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.spese)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.altre_spese)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.rettifica_banca_interessi)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.rettifica_banca_CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.rettifica_usura_interessi)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.rettifica_usura_CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_calcolo_banca.rettifica_usura_spese)
      m_dati_usura_calcolo_banca.tipo_valuta = VALUTA_LIRE
    End If
  End Sub
  Private Sub Azzera_dati_usura_calcolo_banca()
    m_dati_usura_calcolo_banca.numeri_debitori = 0L
    m_dati_usura_calcolo_banca.massimo_scoperto = 0L
    m_dati_usura_calcolo_banca.interessi_debitori = 0.0#
    m_dati_usura_calcolo_banca.CMS = 0.0#
    m_dati_usura_calcolo_banca.spese = 0L
    m_dati_usura_calcolo_banca.altre_spese = 0L
    m_dati_usura_calcolo_banca.rettifica_banca_interessi = 0L
    m_dati_usura_calcolo_banca.rettifica_banca_CMS = 0L
    m_dati_usura_calcolo_banca.rettifica_usura_interessi = 0L
    m_dati_usura_calcolo_banca.rettifica_usura_CMS = 0L
    m_dati_usura_calcolo_banca.rettifica_usura_spese = 0L
    ' After a reset the usury data take the quarter's currency, so the next Aggiorna call converts
    ' nothing.
    m_dati_usura_calcolo_banca.tipo_valuta = m_tipo_valuta
    ' The bank calculation starts with the yearly CMS skip off; the recalculation reset below
    ' starts with it on.
    m_dati_usura_calcolo_banca.salto_CMS_annuale = False
  End Sub

  Public Function competenza_ricalcolo_globale() As dati_competenze
    Dim l_competenza As dati_competenze
    Dim l_competenza_globale As dati_competenze

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.competenza_ricalcolo_globale(): This object has been disposed.")

    ' Returns Nothing when the recalculation is not valid. Otherwise it returns a new sum of all
    ' entries, which the caller owns.
    If Not competenze_ricalcolo_valide Or _
       IsNothing(m_lista_competenze_ricalcolo) Then Return Nothing
    l_competenza_globale = New dati_competenze

    For Each l_competenza In m_lista_competenze_ricalcolo
      l_competenza_globale.somma_competenza(l_competenza)
    Next

    Return l_competenza_globale
  End Function
  Public Property competenze_ricalcolo_valide() As Boolean
    Get
      Return m_consistente And m_competenze_ricalcolo_valide
    End Get

    Set(ByVal Value As Boolean)
      m_competenze_ricalcolo_valide = Value
    End Set
  End Property
  Public ReadOnly Property lista_competenze_ricalcolo() As List(Of dati_competenze)
    Get
      Return m_lista_competenze_ricalcolo
    End Get
  End Property
  Public Sub Aggiungi_competenze_ricalcolo(ByVal l_competenze As dati_competenze)
    m_lista_competenze_ricalcolo.Add(l_competenze)
  End Sub

  Public Property competenza_globale_Deb_ricalcolo() As dati_competenze
    Get
      Return m_competenza_globale_Deb_ricalcolo
    End Get

    Set(ByVal Value As dati_competenze)
      If Not IsNothing(m_competenza_globale_Deb_ricalcolo) Then
        m_competenza_globale_Deb_ricalcolo.Dispose()
        m_competenza_globale_Deb_ricalcolo = Nothing
      End If
      m_competenza_globale_Deb_ricalcolo = Value
    End Set
  End Property
  Public Property competenza_globale_CMS_ricalcolo() As dati_competenze
    Get
      Return m_competenza_globale_CMS_ricalcolo
    End Get

    Set(ByVal Value As dati_competenze)
      If Not IsNothing(m_competenza_globale_CMS_ricalcolo) Then
        m_competenza_globale_CMS_ricalcolo.Dispose()
        m_competenza_globale_CMS_ricalcolo = Nothing
      End If
      m_competenza_globale_CMS_ricalcolo = Value
    End Set
  End Property
  Public Property competenza_globale_Cred_ricalcolo() As dati_competenze
    Get
      Return m_competenza_globale_Cred_ricalcolo
    End Get

    Set(ByVal Value As dati_competenze)
      If Not IsNothing(m_competenza_globale_Cred_ricalcolo) Then
        m_competenza_globale_Cred_ricalcolo.Dispose()
        m_competenza_globale_Cred_ricalcolo = Nothing
      End If
      m_competenza_globale_Cred_ricalcolo = Value
    End Set
  End Property

  ''' <summary>
  ''' Same as the bank reset, but it also disposes the recalculated CMS total.
  ''' </summary>
  Public Sub Reset_competenze_ricalcolo()
    Dim l_competenza As dati_competenze

    'rilascia la lista delle competenze
    If m_lista_competenze_ricalcolo.Count > 0 Then
      For Each l_competenza In m_lista_competenze_ricalcolo
        l_competenza.Dispose()
      Next
    End If
    m_lista_competenze_ricalcolo.Clear()

    'rilascia le competenze globali
    If Not IsNothing(m_competenza_globale_Deb_ricalcolo) Then
      m_competenza_globale_Deb_ricalcolo.Dispose()
      m_competenza_globale_Deb_ricalcolo = Nothing
    End If
    If Not IsNothing(m_competenza_globale_CMS_ricalcolo) Then
      m_competenza_globale_CMS_ricalcolo.Dispose()
      m_competenza_globale_CMS_ricalcolo = Nothing
    End If
    If Not IsNothing(m_competenza_globale_Cred_ricalcolo) Then
      m_competenza_globale_Cred_ricalcolo.Dispose()
      m_competenza_globale_Cred_ricalcolo = Nothing
    End If

    Azzera_dati_usura_ricalcolo()
    m_competenze_ricalcolo_valide = False
  End Sub

  Public ReadOnly Property dati_usura_ricalcolo() As dati_usura
    Get
      Return m_dati_usura_ricalcolo
    End Get
  End Property

  Public Sub Imposta_dati_usura_ricalcolo_Debitori(ByVal l_competenza As dati_competenze, _
                                                   ByVal l_max_scoperto As Long, _
                                                   ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    'numeri e interessi debitori
    m_dati_usura_ricalcolo.numeri_debitori = 0L
    ' As in the bank calculation, numbers are replaced while interest is added to the stored
    ' value.
    If Not IsNothing(l_competenza.dettagli_debitori) Then
      m_dati_usura_ricalcolo.numeri_debitori = l_competenza.dettagli_debitori.numeri_totali
      m_dati_usura_ricalcolo.interessi_debitori = m_dati_usura_ricalcolo.interessi_debitori + l_competenza.dettagli_debitori.interessi_competenza
    End If
    If Not IsNothing(l_competenza.dettagli_debitori_extra) Then
      m_dati_usura_ricalcolo.numeri_debitori = m_dati_usura_ricalcolo.numeri_debitori + l_competenza.dettagli_debitori_extra.numeri_totali
      m_dati_usura_ricalcolo.interessi_debitori = m_dati_usura_ricalcolo.interessi_debitori + l_competenza.dettagli_debitori_extra.interessi_competenza
    End If

    'massimo scoperto
    m_dati_usura_ricalcolo.massimo_scoperto = l_max_scoperto
    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_ricalcolo_CMS(ByVal l_competenza As dati_competenze, _
                                              ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    'commissioni di massimo scoperto
    If Not IsNothing(l_competenza.dettagli_CMS) Then
      m_dati_usura_ricalcolo.CMS = m_dati_usura_ricalcolo.CMS + l_competenza.dettagli_CMS.interessi_competenza
    End If
    If Not IsNothing(l_competenza.dettagli_CMS_extra) Then
      m_dati_usura_ricalcolo.CMS = m_dati_usura_ricalcolo.CMS + l_competenza.dettagli_CMS_extra.interessi_competenza
    End If

    ' Setting the recalculated CMS clears the yearly skip that Azzera_dati_usura_ricalcolo turned
    ' on.
    m_dati_usura_ricalcolo.salto_CMS_annuale = False
    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_ricalcolo_Spese(ByVal l_spese As Long, _
                                                ByVal l_altre_spese As Long, _
                                                ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    ' Expenses and adjustments below are never stored negative: a value ≤ 0 becomes 0.
    If l_spese > 0L Then
      m_dati_usura_ricalcolo.spese = l_spese
    Else
      m_dati_usura_ricalcolo.spese = 0L
    End If
    If l_altre_spese > 0L Then
      m_dati_usura_ricalcolo.altre_spese = l_altre_spese
    Else
      m_dati_usura_ricalcolo.altre_spese = 0L
    End If

    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_ricalcolo_rettifica_interessi(ByVal l_rettifica_usura_interessi As Long, _
                                                              ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    If l_rettifica_usura_interessi > 0L Then
      m_dati_usura_ricalcolo.rettifica_usura_interessi = l_rettifica_usura_interessi
    Else
      m_dati_usura_ricalcolo.rettifica_usura_interessi = 0L
    End If

    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_ricalcolo_rettifica_CMS(ByVal l_rettifica_usura_CMS As Long, _
                                                        ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    If l_rettifica_usura_CMS > 0L Then
      m_dati_usura_ricalcolo.rettifica_usura_CMS = l_rettifica_usura_CMS
    Else
      m_dati_usura_ricalcolo.rettifica_usura_CMS = 0L
    End If

    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Imposta_dati_usura_ricalcolo_rettifica_spese(ByVal l_rettifica_usura_spese As Long, _
                                                          ByVal l_tipo_valuta As Byte)
    Aggiorna_valuta_dati_usura_ricalcolo(l_tipo_valuta)

    If l_rettifica_usura_spese > 0L Then
      m_dati_usura_ricalcolo.rettifica_usura_spese = l_rettifica_usura_spese
    Else
      m_dati_usura_ricalcolo.rettifica_usura_spese = 0L
    End If

    m_dati_usura_ricalcolo.tipo_valuta = l_tipo_valuta
  End Sub
  Public Sub Aggiorna_valuta_dati_usura_ricalcolo(ByVal l_tipo_valuta As Byte)
    If m_dati_usura_ricalcolo.tipo_valuta = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
      riga_scalare.Converti_Lira2Euro(m_dati_usura_ricalcolo.numeri_debitori)
      riga_scalare.Converti_Lira2Euro(m_dati_usura_ricalcolo.massimo_scoperto)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.interessi_debitori)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.spese)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.altre_spese)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.rettifica_banca_interessi)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.rettifica_banca_CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.rettifica_usura_interessi)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.rettifica_usura_CMS)
      riga_valori_competenza.Converti_Lira2Euro(m_dati_usura_ricalcolo.rettifica_usura_spese)
      m_dati_usura_ricalcolo.tipo_valuta = VALUTA_EURO
    ElseIf m_dati_usura_ricalcolo.tipo_valuta = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
      riga_scalare.Converti_Euro2Lira(m_dati_usura_ricalcolo.numeri_debitori)
      riga_scalare.Converti_Euro2Lira(m_dati_usura_ricalcolo.massimo_scoperto)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.interessi_debitori)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.spese)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.altre_spese)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.rettifica_banca_interessi)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.rettifica_banca_CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.rettifica_usura_interessi)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.rettifica_usura_CMS)
      riga_valori_competenza.Converti_Euro2Lira(m_dati_usura_ricalcolo.rettifica_usura_spese)
      m_dati_usura_ricalcolo.tipo_valuta = VALUTA_LIRE
    End If
  End Sub
  Private Sub Azzera_dati_usura_ricalcolo()
    m_dati_usura_ricalcolo.numeri_debitori = 0L
    m_dati_usura_ricalcolo.massimo_scoperto = 0L
    m_dati_usura_ricalcolo.interessi_debitori = 0.0#
    m_dati_usura_ricalcolo.CMS = 0.0#
    m_dati_usura_ricalcolo.spese = 0L
    m_dati_usura_ricalcolo.altre_spese = 0L
    m_dati_usura_ricalcolo.rettifica_banca_interessi = 0L
    m_dati_usura_ricalcolo.rettifica_banca_CMS = 0L
    m_dati_usura_ricalcolo.rettifica_usura_interessi = 0L
    m_dati_usura_ricalcolo.rettifica_usura_CMS = 0L
    m_dati_usura_ricalcolo.rettifica_usura_spese = 0L
    m_dati_usura_ricalcolo.tipo_valuta = m_tipo_valuta
    ' Recalculation starts with the yearly CMS skip on, until Imposta_dati_usura_ricalcolo_CMS
    ' clears it.
    m_dati_usura_ricalcolo.salto_CMS_annuale = True
  End Sub

  '----- PROPRIETA' DELLA LIQUIDAZIONE ANTERGATA DEL TRIMESTRE -----
  Public Property liquidazione_debitori() As tipo_liquidazione_antergata
    Get
      Return m_liquidazione_debitori
    End Get

    Set(ByVal Value As tipo_liquidazione_antergata)
      m_liquidazione_debitori = Value
    End Set
  End Property
  Public Property liquidazione_creditori() As tipo_liquidazione_antergata
    Get
      Return m_liquidazione_creditori
    End Get

    Set(ByVal Value As tipo_liquidazione_antergata)
      m_liquidazione_creditori = Value
    End Set
  End Property
  Public Property liquidazione_CMS() As tipo_liquidazione_antergata
    Get
      Return m_liquidazione_CMS
    End Get

    Set(ByVal Value As tipo_liquidazione_antergata)
      m_liquidazione_CMS = Value
    End Set
  End Property

  '----- PROPRIETA' DEI SALDI PER IL CALCOLO DI CMS DEL TRIMESTRE -----
  Public Property saldi_CMS() As tipo_saldi_CMS
    Get
      Return m_saldi_CMS
    End Get

    Set(ByVal Value As tipo_saldi_CMS)
      m_saldi_CMS = Value
    End Set
  End Property
#End Region

#Region "COSTRUTTORI E DISTRUTTORI"
  'costruttore di base
  Public Sub New(ByVal lanno As Integer, _
                 ByVal lquarto As Byte)
    Me.New(lanno, lquarto, Nothing)
  End Sub

  'distruttore (chiamato dal Dispose)
  'la riallocazione della memoria usata da questo oggetto viene gestita interamente
  'dal Garbage Collector: è sufficiente perdere ogni riferimento - settare tutte le variabili
  'a Nothing per liberare memoria.
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    ' The Flush and Reset calls below throw ObjectDisposedException once disposed is True. They
    ' must all run before the flag is set at the end.
    If Not disposed Then
      If disposing Then

        'libera le liste di scalare e movimenti
        Flush_liste_scalare()
        m_lista_scalare = Nothing
        m_residui_scalare = Nothing
        Flush_lista_movimenti()
        m_lista_movimenti = Nothing
        Flush_liste_costi()
        m_lista_tassi_debito = Nothing
        m_lista_tassi_credito = Nothing
        m_lista_CMS = Nothing
        Flush_lista_competenze_cartacee()
        m_lista_competenze_cartacee = Nothing

        'libera le binding lists di scalare e movimenti
        FlushScalareBindingLists()
        FlushMovimentiBindingList()
        FlushCostiBindingLists()
        FlushCompetenzeCartaceeBindingList()

        'libera le liste delle competenze e le competenze globali
        Reset_competenze_calcolo_banca()
        m_lista_competenze_calcolo_banca = Nothing
        Reset_competenze_ricalcolo()
        m_lista_competenze_ricalcolo = Nothing

      End If
    End If
    ' The flag is set outside the If, so a second Dispose does nothing. After this, every guarded
    ' method throws.
    disposed = True
  End Sub

  'distruttore richiamabile dall'utente
  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    ' Dispose of the managed and unmanaged resources.
    Dispose(True)

    ' Tell the garbage collector not to call the Finalize method 
    ' when this object is garbage collected.
    GC.SuppressFinalize(Me)
  End Sub
  ''' <summary>
  ''' Middle of the quarter: 14 Feb, 16 May, 16 Aug, 15 Nov. A Saturday or Sunday is moved to the
  ''' following Monday. For example, a Saturday 14 Feb becomes Monday 16 Feb.
  ''' </summary>
  Public Shared Function data_centro(ByVal p_anno As Integer, ByVal p_quarto As Byte) As DateTime
    Dim data As DateTime
    If p_quarto = 1 Then
      data = New DateTime(p_anno, 2, 14)
    ElseIf p_quarto = 2 Then
      data = New DateTime(p_anno, 5, 16)
    ElseIf p_quarto = 3 Then
      data = New DateTime(p_anno, 8, 16)
    Else
      data = New DateTime(p_anno, 11, 15)
    End If

    If data.DayOfWeek = DayOfWeek.Saturday Then
      data = DateAdd(DateInterval.Day, 2, data.Date)
    ElseIf data.DayOfWeek = DayOfWeek.Sunday Then
      data = DateAdd(DateInterval.Day, 1, data.Date)
    End If

    Return data
  End Function
  Public Shared Function data_inizio_solare(ByVal p_anno As Integer, ByVal p_quarto As Byte) As DateTime
    Dim l_data As DateTime
    ' The first month is (q − 1) × 3 + 1. For example, quarter 3 starts on 1 July.
    l_data = New DateTime(p_anno, (p_quarto - 1) * 3 + 1, 1)
    Return l_data
  End Function
  'determina la data di inizio contabile del trimestre
  'NOTA: per data di inizio contabile, si intende la data a partire dalla quale sono conteggiati gli interessi
  Public Shared Function data_inizio_contabile(ByVal p_anno As Integer, ByVal p_quarto As Byte) As DateTime
    Dim data As DateTime

    'la data che si cerca è il giorno prima rispetto a quella di inizio solare
    data = New DateTime(p_anno, (p_quarto - 1) * 3 + 1, 1)
    ' The accounting start is the day before the solar start. For example, quarter 2 of 2020
    ' starts on 31 March 2020, the day that closes the previous quarter.
    data = DateAdd(DateInterval.Day, -1, data.Date)

    Return data
  End Function
  Public Shared Function data_fine_solare(ByVal p_anno As Integer, ByVal p_quarto As Byte) As DateTime
    Dim data As DateTime

    'la data che si cerca è il giorno prima rispetto a quella di inizio solare del trimestre successivo
    If p_quarto = 4 Then
      ' For quarter 4 the next start is 1 January of the next year. The solar end is the day
      ' before it.
      data = New DateTime(p_anno + 1, 1, 1)
    Else
      data = New DateTime(p_anno, p_quarto * 3 + 1, 1)
    End If
    data = DateAdd(DateInterval.Day, -1, data.Date)

    Return data
  End Function
  'determina la data di fine contabile del trimestre
  'NOTA: per data di fine contabile, intendiamo generalmente la data di conteggio degli interessi
  '      a tutti gli effetti, tale data è la penultima data del trimestre
  '      Nel caso in cui questa data sia domenica, non si contano più interessi dal venerdì
  Public Shared Function data_fine_contabile(ByVal p_anno As Integer, ByVal p_quarto As Byte) As DateTime
    Dim data As DateTime

    'la data che si cerca è il giorno prima rispetto a quella di inizio solare del trimestre successivo
    If p_quarto = 4 Then
      data = New DateTime(p_anno + 1, 1, 1)
    Else
      data = New DateTime(p_anno, p_quarto * 3 + 1, 1)
    End If
    ' Two days before the next quarter's start. For example, quarter 1 of 2020 ends on 30 March
    ' 2020.
    data = DateAdd(DateInterval.Day, -2, data.Date)

    Return data
  End Function

  Public Shared Sub trova_trimestre_solare(ByVal l_data As DateTime, _
                                           ByRef l_anno As Integer, _
                                           ByRef l_quarto As Byte)

    l_anno = l_data.Year
    If l_data.Month <= 3 Then
      l_quarto = 1
    ElseIf l_data.Month <= 6 Then
      l_quarto = 2
    ElseIf l_data.Month <= 9 Then
      l_quarto = 3
    Else
      l_quarto = 4
    End If

  End Sub
  Public Shared Sub trova_trimestre_contabile(ByVal l_data As DateTime, _
                                              ByRef l_anno As Integer, _
                                              ByRef l_quarto As Byte)

    ' The last solar day of a quarter belongs to the next accounting quarter. For example, 31 Dec
    ' 2020 gives quarter 1 of 2021, matching data_inizio_contabile.
    trova_trimestre_solare(l_data, l_anno, l_quarto)
    If l_data = data_fine_solare(l_anno, l_quarto) Then
      If l_quarto < 4 Then
        l_quarto = l_quarto + 1
      Else
        l_quarto = 1
        l_anno = l_anno + 1
      End If
    End If

  End Sub
#End Region

#Region "GESTIONE DEI DATI"
  'metodo che, in base al tipo di data scalare impostato,
  'definisce quella che è la data default della rimessa serale del trimestre
  Public Function data_default_operazione_scalare(ByVal l_data_valuta As DateTime) As DateTime

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.data_default_operazione_scalare(): This object has been disposed.")

    If m_tipo_data_operazione_scalare = tipo_data_scalare.inizio_trimestre Then
      Return data_inizio_solare(m_anno, m_quarto)
    ElseIf m_tipo_data_operazione_scalare = tipo_data_scalare.centro_trimestre Then
      Return data_centro(m_anno, m_quarto)
    ElseIf m_tipo_data_operazione_scalare = tipo_data_scalare.data_specifica Then
      Return m_data_specifica_operazione_scalare
    Else

      ' With data valuta, the date is clamped to the solar quarter. For example, a valuta of 28
      ' Dec for Q1 gives 1 January.
      If l_data_valuta < data_inizio_solare(m_anno, m_quarto) Then
        Return data_inizio_solare(m_anno, m_quarto)
      ElseIf l_data_valuta > data_fine_solare(m_anno, m_quarto) Then
        Return data_fine_solare(m_anno, m_quarto)
      Else
        Return l_data_valuta
      End If

    End If

  End Function

  Public Shared Function compara_parametri(ByVal a As dati_trimestre, _
                                           ByVal b As dati_trimestre) As Boolean

    ' Only the settlement and CMS balance settings are compared; the lists and amounts are not.
    Return (a.saldi_CMS = b.saldi_CMS And _
            a.liquidazione_debitori = b.liquidazione_debitori And _
            a.liquidazione_creditori = b.liquidazione_creditori And _
            a.liquidazione_CMS = b.liquidazione_CMS)

  End Function

  ''' <summary>
  ''' Empties the scalare and residui lists; the lists themselves are kept for reuse.
  ''' </summary>
  Private Sub Flush_liste_scalare()
    Dim lriga As riga_scalare
    Dim lriga_residuo As riga_scalare

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.Flush_liste_scalare(): This object has been disposed.")

    'rilascia la lista scalare
    If Not IsNothing(m_lista_scalare) AndAlso m_lista_scalare.Count > 0 Then
      For Each lriga In m_lista_scalare
        lriga = Nothing
      Next
      m_lista_scalare.Clear()
    End If

    'rilascia la lista dei residui scalare
    If Not IsNothing(m_residui_scalare) AndAlso m_residui_scalare.Count > 0 Then
      For Each lriga_residuo In m_residui_scalare
        lriga_residuo = Nothing
      Next
      m_residui_scalare.Clear()
    End If

    'imposta come non valido il conto
    m_postergati_scalare = 0
    ' Consistency is cleared only if scalare data were valid. The postponed balance is zeroed in
    ' every case.
    If m_dati_scalare_valid Then
      m_dati_scalare_valid = False
      m_consistente = False
    End If
  End Sub
  Private Sub Flush_lista_movimenti()
    Dim lriga As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.Flush_lista_movimenti(): This object has been disposed.")

    'rilascia la lista movimenti
    If Not IsNothing(m_lista_movimenti) AndAlso m_lista_movimenti.Count > 0 Then
      For Each lriga In m_lista_movimenti
        lriga = Nothing
      Next
      m_lista_movimenti.Clear()
    End If
    ' The final balance is zeroed with the list, so CommittDaContoAggiornato can add to it from 0.
    m_saldo_finale_movimenti = 0
    If m_dati_movimenti_valid Then
      m_dati_movimenti_valid = False
      m_consistente = False
    End If
  End Sub
  ''' <summary>
  ''' Empties all three cost lists and always marks the quarter inconsistent.
  ''' </summary>
  Private Sub Flush_liste_costi()
    Dim riga_tasso_debito As riga_condizioni_competenza
    Dim riga_tasso_credito As riga_condizioni_competenza
    Dim riga_CMS As riga_condizioni_competenza

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.Flush_liste_costi(): This object has been disposed.")

    'rilascia la lista di tassi di debito
    If Not IsNothing(m_lista_tassi_debito) AndAlso m_lista_tassi_debito.Count > 0 Then
      For Each riga_tasso_debito In m_lista_tassi_debito
        riga_tasso_debito = Nothing
      Next
      m_lista_tassi_debito.Clear()
    End If

    'rilascia la lista di tassi di credito
    If Not IsNothing(m_lista_tassi_credito) AndAlso m_lista_tassi_credito.Count > 0 Then
      For Each riga_tasso_credito In m_lista_tassi_credito
        riga_tasso_credito = Nothing
      Next
      m_lista_tassi_credito.Clear()
    End If

    'rilascia la lista di commissioni di massimo scoperto
    If Not IsNothing(m_lista_CMS) AndAlso m_lista_CMS.Count > 0 Then
      For Each riga_CMS In m_lista_CMS
        riga_CMS = Nothing
      Next
      m_lista_CMS.Clear()
    End If

    'imposta come non valido il conto
    m_consistente = False
  End Sub
  ''' <summary>
  ''' Clears the paper rows and always marks the quarter inconsistent.
  ''' </summary>
  Private Sub Flush_lista_competenze_cartacee()
    Dim riga As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.Flush_lista_competenze_cartacee(): This object has been disposed.")

    'rilascia la lista movimenti
    If Not IsNothing(m_lista_competenze_cartacee) AndAlso m_lista_competenze_cartacee.Count > 0 Then
      For Each riga In m_lista_competenze_cartacee
        riga = Nothing
      Next
      m_lista_competenze_cartacee.Clear()
    End If

    'imposta come non valido il conto
    m_consistente = False
  End Sub

  ''' <summary>
  ''' Drops both scalare grids. The next Get call rebuilds them from the lists.
  ''' </summary>
  Public Sub FlushScalareBindingLists()
    Dim lbinding_scalare As riga_scalare
    Dim lbinding_residuo As riga_scalare

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.FlushScalareBindingLists(): This object has been disposed.")

    'rilascia la lista scalare
    If Not IsNothing(m_scalare_bindingList) AndAlso m_scalare_bindingList.Count > 0 Then
      For Each lbinding_scalare In m_scalare_bindingList
        lbinding_scalare = Nothing
      Next
      m_scalare_bindingList.Clear()
    End If
    m_scalare_bindingList = Nothing

    'rilascia la lista dei residui scalare
    If Not IsNothing(m_residui_bindingList) AndAlso m_residui_bindingList.Count > 0 Then
      For Each lbinding_residuo In m_residui_bindingList
        lbinding_residuo = Nothing
      Next
      m_residui_bindingList.Clear()
    End If
    m_residui_bindingList = Nothing

  End Sub
  ''' <summary>
  ''' Drops the movement grid; GetMovimentiBindingList rebuilds it.
  ''' </summary>
  Public Sub FlushMovimentiBindingList()
    Dim lbinding_movimenti As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.FlushMovimentiBindingList(): This object has been disposed.")

    'rilascia la binding list
    If Not IsNothing(m_movimenti_bindingList) AndAlso m_movimenti_bindingList.Count > 0 Then
      For Each lbinding_movimenti In m_movimenti_bindingList
        lbinding_movimenti = Nothing
      Next
      m_movimenti_bindingList.Clear()
    End If
    m_movimenti_bindingList = Nothing
  End Sub
  ''' <summary>
  ''' The default -1 means every cost type. A single type leaves the other grids open.
  ''' </summary>
  Public Sub FlushCostiBindingLists(Optional ByVal l_tipo_costo As tipo_competenza = CType(-1, tipo_competenza))
    Dim riga_tasso_debito As riga_condizioni_competenza
    Dim riga_tasso_credito As riga_condizioni_competenza
    Dim riga_CMS As riga_condizioni_competenza

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.FlushCostiBindingLists(): This object has been disposed.")

    ' Mono moves a grid still bound to a cleared list off its current row before it takes the rows
    ' away, and the rate grids then read items that are gone: there the lists are only dropped.
    Dim svuota As Boolean = Not SU_MONO

    If l_tipo_costo = tipo_competenza.tasso_debito Or l_tipo_costo = CType(-1, tipo_competenza) Then
      If Not IsNothing(m_tassi_debito_bindingList) AndAlso m_tassi_debito_bindingList.Count > 0 Then
        For Each riga_tasso_debito In m_tassi_debito_bindingList
          riga_tasso_debito = Nothing
        Next
        If svuota Then m_tassi_debito_bindingList.Clear()
      End If
      m_tassi_debito_bindingList = Nothing
    End If

    If l_tipo_costo = tipo_competenza.tasso_credito Or l_tipo_costo = CType(-1, tipo_competenza) Then
      If Not IsNothing(m_tassi_credito_bindingList) AndAlso m_tassi_credito_bindingList.Count > 0 Then
        'rilascia la binding list di tassi di credito
        For Each riga_tasso_credito In m_tassi_credito_bindingList
          riga_tasso_credito = Nothing
        Next
        If svuota Then m_tassi_credito_bindingList.Clear()
      End If
      m_tassi_credito_bindingList = Nothing
    End If

    If l_tipo_costo = tipo_competenza.CMS Or l_tipo_costo = CType(-1, tipo_competenza) Then
      'rilascia la binding list di commissioni di massimo scoperto
      If Not IsNothing(m_CMS_bindingList) AndAlso m_CMS_bindingList.Count > 0 Then
        For Each riga_CMS In m_CMS_bindingList
          riga_CMS = Nothing
        Next
        If svuota Then m_CMS_bindingList.Clear()
      End If
      m_CMS_bindingList = Nothing
    End If
  End Sub
  ''' <summary>
  ''' Drops the paper-rows grid; GetCompetenzeCartaceeBindingList rebuilds it.
  ''' </summary>
  Public Sub FlushCompetenzeCartaceeBindingList()
    Dim lbinding_movimenti As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.FlushCompetenzeCartaceeBindingList(): This object has been disposed.")

    'rilascia la binding list
    If Not IsNothing(m_competenze_cartacee_bindingList) AndAlso m_competenze_cartacee_bindingList.Count > 0 Then
      For Each lbinding_movimenti In m_competenze_cartacee_bindingList
        lbinding_movimenti = Nothing
      Next
      m_competenze_cartacee_bindingList.Clear()
    End If
    m_competenze_cartacee_bindingList = Nothing
  End Sub

  ''' <summary>
  ''' The grid receives clones, so edits there reach m_lista_scalare only through a commit. It
  ''' returns Nothing when no scalare list exists.
  ''' </summary>
  Public Function GetScalareBindingList() As MyBindingList(Of riga_scalare)
    Dim lbinding_scalare As riga_scalare
    Dim lriga_scalare As riga_scalare

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.GetScalareBindingList(): This object has been disposed.")

    'rilascia la lista scalare
    If Not IsNothing(m_scalare_bindingList) AndAlso m_scalare_bindingList.Count > 0 Then
      For Each lbinding_scalare In m_scalare_bindingList
        lbinding_scalare = Nothing
      Next
      m_scalare_bindingList.Clear()
    End If
    m_scalare_bindingList = Nothing
    If Not IsNothing(m_lista_scalare) Then

      m_scalare_bindingList = New MyBindingList(Of riga_scalare)
      For Each lriga_scalare In m_lista_scalare
        m_scalare_bindingList.Add(lriga_scalare.Clone)
      Next

    End If

    Return m_scalare_bindingList

  End Function
  Public Function GetResiduiBindingList() As MyBindingList(Of riga_scalare)
    Dim lbinding_residuo As riga_scalare
    Dim lriga_residuo As riga_scalare

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.GetResiduiBindingList(): This object has been disposed.")

    'rilascia la lista residui scalare
    If Not IsNothing(m_residui_bindingList) AndAlso m_residui_bindingList.Count > 0 Then
      For Each lbinding_residuo In m_residui_bindingList
        lbinding_residuo = Nothing
      Next
      m_residui_bindingList.Clear()
    End If
    m_residui_bindingList = Nothing
    If Not IsNothing(m_residui_scalare) Then

      m_residui_bindingList = New MyBindingList(Of riga_scalare)
      For Each lriga_residuo In m_residui_scalare
        m_residui_bindingList.Add(lriga_residuo.Clone)
      Next

    End If

    Return m_residui_bindingList

  End Function
  Public Function GetMovimentiBindingList() As MyBindingList(Of riga_movimenti)
    Dim riga_movimento As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.GetMovimentiBindingList(): This object has been disposed.")

    ' Returns Nothing when no movement list exists.
    FlushMovimentiBindingList()
    If Not IsNothing(m_lista_movimenti) Then
      m_movimenti_bindingList = New MyBindingList(Of riga_movimenti)
      For Each riga_movimento In m_lista_movimenti
        m_movimenti_bindingList.Add(riga_movimento.Clone)
      Next
    End If
    Return m_movimenti_bindingList

  End Function
  Public Function GetCompetenzeCartaceeBindingList() As MyBindingList(Of riga_movimenti)
    Dim riga_movimento As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.GetCompetenzeCartaceeBindingList(): This object has been disposed.")

    FlushCompetenzeCartaceeBindingList()
    ' Always returns a list, empty when there are no paper rows.
    m_competenze_cartacee_bindingList = New MyBindingList(Of riga_movimenti)
    If Not IsNothing(m_lista_competenze_cartacee) Then
      For Each riga_movimento In m_lista_competenze_cartacee
        m_competenze_cartacee_bindingList.Add(riga_movimento.Clone)
      Next
    End If
    Return m_competenze_cartacee_bindingList

  End Function

  Public Function GetCostiBindingList(ByVal l_tipo As tipo_competenza) As MyBindingList(Of riga_condizioni_competenza)
    Dim l_riga_tasso_debito As riga_condizioni_competenza
    Dim l_riga_tasso_credito As riga_condizioni_competenza
    Dim l_riga_CMS As riga_condizioni_competenza

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.GetCostiBindingList(): This object has been disposed.")

    ' Only the grid of the requested type is rebuilt; the other cost grids stay as they are.
    FlushCostiBindingLists(l_tipo)
    Select Case l_tipo

      'lista di tassi di debito
      Case tipo_competenza.tasso_debito
        m_tassi_debito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
        If Not IsNothing(m_lista_tassi_debito) Then
          For Each l_riga_tasso_debito In m_lista_tassi_debito
            m_tassi_debito_bindingList.Add(l_riga_tasso_debito.Clone)
          Next
        End If
        Return m_tassi_debito_bindingList

        'lista di tassi di credito
      Case tipo_competenza.tasso_credito
        m_tassi_credito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
        If Not IsNothing(m_lista_tassi_credito) Then
          For Each l_riga_tasso_credito In m_lista_tassi_credito
            m_tassi_credito_bindingList.Add(l_riga_tasso_credito.Clone)
          Next
        End If
        Return m_tassi_credito_bindingList

        'lista di commissioni di massimo scoperto
      Case tipo_competenza.CMS
        m_CMS_bindingList = New MyBindingList(Of riga_condizioni_competenza)
        If Not IsNothing(m_lista_CMS) Then
          For Each l_riga_CMS In m_lista_CMS
            m_CMS_bindingList.Add(l_riga_CMS.Clone)
          Next
        End If
        Return m_CMS_bindingList

      Case Else
        ' An unknown type throws after the grid of that type has been flushed.
        Throw New NotSupportedException("dati_trimestre.GetCostiBindingList(): Unknown cost type.")

    End Select

  End Function

  ''' <summary>
  ''' Copies the three cost grids back into the lists. It returns False only when no cost binding
  ''' list is open.
  ''' </summary>
  Private Function CommittCostiBindingLists() As Boolean
    Dim l_riga_tasso_debito As riga_condizioni_competenza
    Dim l_riga_tasso_credito As riga_condizioni_competenza
    Dim l_riga_CMS As riga_condizioni_competenza

    Dim ok As Boolean = False

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittCostiBindingLists(): This object has been disposed.")

    'verifica se ci sono dati in uscita
    If IsNothing(m_tassi_debito_bindingList) And _
       IsNothing(m_tassi_credito_bindingList) And _
       IsNothing(m_CMS_bindingList) Then Return False

    ' All three lists are cleared, so any type whose binding list was never requested ends up
    ' empty after this commit.
    Flush_liste_costi()

    'aggiorna la lista dei tassi di debito
    If Not IsNothing(m_tassi_debito_bindingList) Then
      For Each l_riga_tasso_debito In m_tassi_debito_bindingList
        ' The type is forced from the target list before cloning, so a row always matches the list
        ' it lands in.
        l_riga_tasso_debito.tipo = tipo_competenza.tasso_debito
        m_lista_tassi_debito.Add(l_riga_tasso_debito.Clone)
      Next
      ' Rows are kept sorted by decorrenza and limite, the order the cost calculation reads them
      ' in.
      m_lista_tassi_debito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
      ok = True
    End If

    'aggiorna la lista dei tassi di credito
    If Not IsNothing(m_tassi_credito_bindingList) Then
      For Each l_riga_tasso_credito In m_tassi_credito_bindingList
        l_riga_tasso_credito.tipo = tipo_competenza.tasso_credito
        m_lista_tassi_credito.Add(l_riga_tasso_credito.Clone)
      Next
      m_lista_tassi_credito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
      ok = True
    End If

    'aggiorna la lista delle CMS
    If Not IsNothing(m_CMS_bindingList) Then
      For Each l_riga_CMS In m_CMS_bindingList
        l_riga_CMS.tipo = tipo_competenza.CMS
        m_lista_CMS.Add(l_riga_CMS.Clone)
      Next
      m_lista_CMS.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
      ok = True
    End If


    'libera le binding lists
    FlushCostiBindingLists()

    Return ok
  End Function
  ''' <summary>
  ''' Copies the paper rows back from the grid. Each row is redated to the solar quarter end and
  ''' given the deposit type that fits its description and sign.
  ''' </summary>
  Private Function CommittCompetenzeCartaceeBindingList() As Boolean
    Dim l_riga As riga_movimenti

    Dim l_tipo_rimessa As tipo_rimessa
    Dim ok As Boolean = False

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittCompetenzeCartaceeBindingLists(): This object has been disposed.")

    'verifica se ci sono dati in uscita
    If IsNothing(m_competenze_cartacee_bindingList) Then Return False
    Flush_lista_competenze_cartacee()

    'aggiorna la lista delle competenze cartacee
    For Each l_riga In m_competenze_cartacee_bindingList
      'determina il tipo di rimessa della riga (in caso ci sia)
      If l_riga.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) And _
         l_riga.avere >= l_riga.dare Then
        ' A credit interest row with avere ≥ dare is put back in deposit only for a negative
        ' balance.
        l_tipo_rimessa = tipo_rimessa.saldo_neg_extra
      ElseIf l_riga.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito) And _
         l_riga.avere > l_riga.dare Then
        ' Debit interest, CMS and quarter expenses shown as credits are never put back in deposit.
        l_tipo_rimessa = tipo_rimessa.mai
      ElseIf l_riga.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS) And _
         l_riga.avere > l_riga.dare Then
        l_tipo_rimessa = tipo_rimessa.mai
      ElseIf riga_movimenti.Is_spese_trimestrali(l_riga.descrizione) And _
         l_riga.avere > l_riga.dare Then
        l_tipo_rimessa = tipo_rimessa.mai
      ElseIf l_riga.avere > l_riga.dare Then
        ' Any other credit row takes the default deposit type for movements. Debit rows below are
        ' never put back.
        l_tipo_rimessa = DEFAULT_RIMESSA_MOVIMENTI
      Else
        l_tipo_rimessa = tipo_rimessa.mai
      End If

      'rigenera le date della riga e il tipo rimessa
      l_riga.SetAllData(data_fine_solare(m_anno, m_quarto), _
                        l_riga.valuta, _
                        l_riga.dare, _
                        l_riga.avere, _
                        l_riga.descrizione, _
                        l_tipo_rimessa, _
                        0L, _
                        0L, _
                        riga_movimenti.CalcolaDataDisponibilità(data_fine_solare(m_anno, m_quarto), _
                                                                l_riga.valuta, _
                                                                l_riga.descrizione), _
                        l_riga.nota, _
                        l_riga.messaggio)

      ' SetAllData has already rewritten the binding-list row in place, before the clone is
      ' stored.
      m_lista_competenze_cartacee.Add(l_riga.Clone)
    Next
    ok = True

    'libera la binding list
    FlushCompetenzeCartaceeBindingList()

    Return ok
  End Function

  ''' <summary>
  ''' Commits rows entered as scalare (tipo_inserimento 1). It returns False without touching
  ''' anything when no scalare grid is open.
  ''' </summary>
  Public Function CommittDaScalareInserimento(ByVal lvaluta As Byte, _
                                              ByVal lpostergati_scalare As Long, _
                                              ByVal ltipo_data_operazione_scalare As tipo_data_scalare, _
                                              ByVal ldata_specifica_operazione_scalare As DateTime, _
                                              ByVal ldata_disponibilità_scalare As Byte, _
                                              ByVal ltipo_rettifiche_coincidenti As Byte, _
                                              ByVal laliquota_fiscale As Double, _
                                              ByVal lspese_no_ricalcolo As Long, _
                                              ByVal lspese_usura As Long, _
                                              ByVal lcreditori_liquidazione As tipo_liquidazione_antergata, _
                                              ByVal ldebitori_liquidazione As tipo_liquidazione_antergata, _
                                              ByVal lCMS_liquidazione As tipo_liquidazione_antergata, _
                                              ByVal lsaldi_CMS As tipo_saldi_CMS, _
                                              ByVal ltipo_rimessa_scalare As tipo_rimessa) As Boolean
    Dim ok As Boolean = False
    Dim lbinding_scalare As riga_scalare

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittDaScalareInserimento(): This object has been disposed.")

    ' The scalare rows are committed even if the result is False; False also comes from the
    ' absence of any open cost grid.
    If Not IsNothing(m_scalare_bindingList) Then
      'flusha le liste esistenti
      Flush_lista_movimenti()
      Flush_liste_scalare()
      Reset_competenze_calcolo_banca()
      Reset_competenze_ricalcolo()
      m_tipo_inserimento = INS_SCALARE

      '----- INIZIALIZZA LISTA TEORICA DI SCALARE -----
      For Each lbinding_scalare In m_scalare_bindingList
        m_lista_scalare.Add(lbinding_scalare.Clone)
      Next
      FlushScalareBindingLists()
      ' Rows are sorted by data valuta, the order Finalizza_conto expects.
      m_lista_scalare.Sort(AddressOf comparatore.ComparaScalareByDataValuta)
      m_dati_scalare_valid = True

      'deve sicuramente subire un aggiornamento
      m_consistente = False

      '----- INIZIALIZZA VALUTA -----
      m_tipo_valuta = lvaluta

      '----- INIZIALIZZA DATI DELLA CONTABILITA' A SCALARE -----
      m_aliquota_fiscale = laliquota_fiscale
      m_spese_no_ricalcolo = lspese_no_ricalcolo
      m_spese_usura = lspese_usura
      '----- INIZIALIZZA DATI RIMESSA IN DEPOSITO -----
      m_postergati_scalare = lpostergati_scalare
      m_tipo_data_operazione_scalare = ltipo_data_operazione_scalare
      m_data_specifica_operazione_scalare = ldata_specifica_operazione_scalare
      m_data_disponibilità_scalare = ldata_disponibilità_scalare
      m_tipo_rettifiche_coincidenti = ltipo_rettifiche_coincidenti
      m_tipo_rimessa_scalare = ltipo_rimessa_scalare

      '----- INIZIALIZZA LISTE DEI MOVIMENTI, DELLA SCALARE E DEI COSTI -----
      ok = CommittCostiBindingLists()
      ' Both commits run. ok is True only if the cost commit and the paper commit both succeed.
      ok = ok And CommittCompetenzeCartaceeBindingList()
      m_liquidazione_creditori = lcreditori_liquidazione
      m_liquidazione_debitori = ldebitori_liquidazione
      m_liquidazione_CMS = lCMS_liquidazione

      '----- INIZIALIZZA DATI CALCOLO TASSO CMS DEL TRIMESTRE -----
      m_saldi_CMS = lsaldi_CMS

    End If

    Return ok
  End Function
  ''' <summary>
  ''' Same as the scalare commit, but for movements (tipo_inserimento 0). Only this path sets the
  ''' flag that adds usury expenses.
  ''' </summary>
  Public Function CommittDaMovimentiInserimento(ByVal lvaluta As Byte, _
                                                ByVal lsaldo_iniziale_movimenti As Long, _
                                                ByVal laliquota_fiscale As Double, _
                                                ByVal lspese_no_ricalcolo As Long, _
                                                ByVal lspese_usura As Long, _
                                                ByVal laggiungi_spese_usura As Boolean, _
                                                ByVal lcreditori_liquidazione As tipo_liquidazione_antergata, _
                                                ByVal ldebitori_liquidazione As tipo_liquidazione_antergata, _
                                                ByVal lCMS_liquidazione As tipo_liquidazione_antergata, _
                                                ByVal lsaldi_CMS As tipo_saldi_CMS) As Boolean
    Dim ok As Boolean = False
    Dim lbinding_movimenti As riga_movimenti

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittMovimentiBindingList(): This object has been disposed.")

    If Not IsNothing(m_movimenti_bindingList) Then
      'flusha le liste esistenti
      Flush_lista_movimenti()
      Flush_liste_scalare()
      Reset_competenze_calcolo_banca()
      Reset_competenze_ricalcolo()
      m_tipo_inserimento = INS_MOVIMENTI

      '----- INIZIALIZZA LISTA DEI MOVIMENTI -----
      For Each lbinding_movimenti In m_movimenti_bindingList
        m_lista_movimenti.Add(lbinding_movimenti.Clone)
      Next
      FlushMovimentiBindingList()
      ' Sorted by operation date and valuta, the order used everywhere except in Save.
      m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
      m_dati_movimenti_valid = True

      'deve sicuramente subire un aggiornamento
      m_consistente = False

      '----- INIZIALIZZA VALUTA -----
      m_tipo_valuta = lvaluta

      '----- INIZIALIZZA DATI DELLA CONTABILITA' A SCALARE -----
      m_aliquota_fiscale = laliquota_fiscale
      m_spese_no_ricalcolo = lspese_no_ricalcolo
      m_spese_usura = lspese_usura
      m_aggiungi_spese_usura = laggiungi_spese_usura

      '----- INIZIALIZZA DATI RIMESSA IN DEPOSITO -----
      m_saldo_iniziale_movimenti = lsaldo_iniziale_movimenti

      '----- INIZIALIZZA LISTE DEI MOVIMENTI, DELLA SCALARE E DEI COSTI -----
      ok = CommittCostiBindingLists()
      ok = ok And CommittCompetenzeCartaceeBindingList()
      m_liquidazione_creditori = lcreditori_liquidazione
      m_liquidazione_debitori = ldebitori_liquidazione
      m_liquidazione_CMS = lCMS_liquidazione

      '----- INIZIALIZZA DATI CALCOLO TASSO CMS DEL TRIMESTRE -----
      m_saldi_CMS = lsaldi_CMS

    End If

    Return ok
  End Function

  Public Sub Aggiungi_movimento(ByVal lriga As riga_movimenti, _
                                ByVal lvaluta As Byte)
    'flusha le liste calcolate
    Reset_competenze_calcolo_banca()
    Reset_competenze_ricalcolo()
    ' Adding a movement switches the quarter to movement input.
    m_tipo_inserimento = INS_MOVIMENTI

    'verifica la valuta dell'utente
    If Not m_tipo_valuta = lvaluta Then Call CambiaValuta()

    'modifica la lista dei movimenti
    m_lista_movimenti.Add(lriga.Clone)
    ' The new row is assumed to be in lvaluta already. CambiaValuta has just brought the stored
    ' data to it, assuming lvaluta is 0 or 1.
    m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
    m_dati_movimenti_valid = True

    'deve sicuramente subire un aggiornamento
    m_consistente = False
  End Sub
  Public Sub Aggiungi_riga_cartacea(ByVal lriga As riga_movimenti, _
                                    ByVal lvaluta As Byte, _
                                    ByVal replace As Boolean, _
                                    Optional ByVal index As Integer = -1)
    'flusha le liste calcolate
    Reset_competenze_calcolo_banca()
    Reset_competenze_ricalcolo()

    'verifica la valuta dell'utente
    If Not m_tipo_valuta = lvaluta Then Call CambiaValuta()

    'verifica l'esistenza dell'indice (per inserzione o sostituzione)
    If index < 0 OrElse index > m_lista_competenze_cartacee.Count - 1 Then  'indice non valido
      ' An index outside the list appends. A valid index replaces when replace is True, otherwise
      ' inserts.
      m_lista_competenze_cartacee.Add(lriga.Clone)
    ElseIf replace Then  'modifica una riga preesistente
      m_lista_competenze_cartacee(index) = Nothing
      m_lista_competenze_cartacee(index) = lriga.Clone
    Else  'inserisce una riga nella posizione specificata
      m_lista_competenze_cartacee.Insert(index, lriga.Clone)
    End If

    'deve sicuramente subire un aggiornamento
    m_consistente = False
  End Sub

  Public Sub Aggiungi_riga_competenza(ByVal lriga As riga_condizioni_competenza, _
                                      ByVal lvaluta As Byte)
    'flusha le liste calcolate
    Reset_competenze_calcolo_banca()
    Reset_competenze_ricalcolo()

    'verifica la valuta dell'utente
    If Not m_tipo_valuta = lvaluta Then Call CambiaValuta()

    'modifica la lista delle competenze
    Select Case lriga.tipo
      ' A row whose tipo matches none of the three cases is not stored, though the computed data
      ' have already been reset.
      Case tipo_competenza.tasso_credito
        m_lista_tassi_credito.Add(lriga.Clone)
        m_lista_tassi_credito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
      Case tipo_competenza.tasso_debito
        m_lista_tassi_debito.Add(lriga.Clone)
        m_lista_tassi_debito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
      Case tipo_competenza.CMS
        m_lista_CMS.Add(lriga.Clone)
        m_lista_CMS.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
    End Select

    'deve sicuramente subire un aggiornamento
    m_consistente = False
  End Sub

  Public Sub Annulla_spese_trimestrali_in_ricalcolo()
    Dim l_spese_trimestrali As Long
    Dim count As Integer
    Dim count_massimo As Integer

    'somma le spese trimestrali, che saranno annullate
    l_spese_trimestrali = 0L
    ' count_massimo is the number of tipo_competenza values. Rows from that index on are the
    ' quarter expenses. For example, with N types, rows N, N+1, … are summed as dare − avere.
    count_massimo = [Enum].GetValues(GetType(tipo_competenza)).GetUpperBound(0) + 1                    'tiene conto della removal di tutte le competenze
    ' Only the expenses after the typed rows count. For example, expenses with dare 50 and dare 20
    ' give 70, which becomes spese_no_ricalcolo.
    For count = count_massimo To m_lista_competenze_cartacee.Count - 1 Step 1
      l_spese_trimestrali = l_spese_trimestrali + m_lista_competenze_cartacee(count).dare - m_lista_competenze_cartacee(count).avere
    Next

    'annulla le spese trimestrali
    If m_spese_no_ricalcolo <> l_spese_trimestrali Then
      Reset_competenze_calcolo_banca()
      Reset_competenze_ricalcolo()

      '----- MODIFICA DATI DELLA CONTABILITA' A SCALARE -----
      m_spese_no_ricalcolo = l_spese_trimestrali

      'ricalcola le competenze e le liste
      m_consistente = False
    End If
  End Sub
  Public Sub Ripristina_spese_trimestrali_in_ricalcolo()
    If m_spese_no_ricalcolo <> 0L Then
      Reset_competenze_calcolo_banca()
      Reset_competenze_ricalcolo()

      '----- MODIFICA DATI DELLA CONTABILITA' A SCALARE -----
      m_spese_no_ricalcolo = 0L

      'ricalcola le competenze e le liste
      m_consistente = False
    End If
  End Sub

  ''' <summary>
  ''' Marks the quarter for a refresh without touching its lists.
  ''' </summary>
  Public Function CommittDaContoAggiornato() As Boolean
    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittDaConto(): This object has been disposed.")

    'deve subire sicuramente un'aggiornamento
    m_consistente = False

    Return True
  End Function

  Public Function CommittDaContoAggiornato(ByVal p_global_lista_movimenti As List(Of riga_movimenti), _
                                           ByVal p_lista_scalare As List(Of riga_scalare)) As Boolean
    ' With no local list, the rows already stored are kept and only the scalare is rebuilt.
    Return CommittDaContoAggiornato(Nothing, p_global_lista_movimenti, p_lista_scalare)
  End Function
  ''' <summary>
  ''' Rebuilds the quarter from the whole account. It rebuilds the movement list, cuts out this
  ''' quarter's part of the account-wide scalare (plus residui from an earlier accounting quarter),
  ''' inserts the quarter-end carry-over rows, and closes the scalare. It returns False, with both
  ''' lists flushed, when Finalizza_conto fails.
  ''' </summary>
  Public Function CommittDaContoAggiornato(ByVal p_local_lista_movimenti As List(Of riga_movimenti), _
                                           ByVal p_global_lista_movimenti As List(Of riga_movimenti), _
                                           ByVal p_lista_scalare As List(Of riga_scalare), _
                                           Optional ByVal offset_posizione_precedente As Integer = 0) As Boolean
    Dim l_index_fine_memorizzazione As Integer
    Dim l_index_me As Integer
    Dim l_index_conto As Integer
    Dim l_anno_inizio_contabile As Integer
    Dim l_quarto_inizio_contabile As Byte

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CommittDaContoAggiornato(): This object has been disposed.")

    'flusha le liste calcolate
    Dim l_data_inizio_memorizzazione As New Date(9999, 12, 31)
    ' The computed interest and usury data are discarded first: anything computed on the old lists
    ' would no longer match the rebuilt ones.
    Reset_competenze_calcolo_banca()
    Reset_competenze_ricalcolo()

    'creazione della lista di movimenti locale
    '----- INIZIALIZZA LISTA DEI MOVIMENTI -----
    If Not IsNothing(p_local_lista_movimenti) Then
      Flush_lista_movimenti()
      Dim riga_locale_originale As riga_movimenti
      Dim riga_locale_rettificata As riga_movimenti
      ' Each local row is cloned and its posizione shifted down by offset_posizione_precedente.
      ' For example, a row at position 12 with offset 10 becomes position 2. The caller's rows are
      ' left unchanged.
      For Each riga_locale_originale In p_local_lista_movimenti
        riga_locale_rettificata = riga_locale_originale.Clone
        With riga_locale_rettificata
          .posizione = .posizione - offset_posizione_precedente
        End With
        m_lista_movimenti.Add(riga_locale_rettificata)
        ' The final balance is summed from the original rows before conversion. It is converted
        ' together with the list just below, so both end up in the quarter's currency.
        m_saldo_finale_movimenti = m_saldo_finale_movimenti + riga_locale_originale.avere - riga_locale_originale.dare
      Next
      'converte la lista nella valuta locale
      If m_tipo_valuta = VALUTA_LIRE Then
        ' Incoming rows are treated as euro. They are converted only when the quarter is held in
        ' lire (tipo_valuta 0).
        Riga_movimenti.Converti_Euro2Lira(m_lista_movimenti)
        Riga_movimenti.Converti_Euro2Lira(m_saldo_finale_movimenti)
      End If

      ' The storage start is the valuta of the first row in the order given, taken before the sort
      ' below. With no rows it stays at 31/12/9999.
      If m_lista_movimenti.Count > 0 Then l_data_inizio_memorizzazione = m_lista_movimenti(0).valuta
    Else
      m_saldo_finale_movimenti = 0
      ' Without a local list, the rows already stored are kept. Their earliest valuta and their
      ' balance are recomputed from scratch.
      For Each la_riga_movimenti As riga_movimenti In m_lista_movimenti
        If la_riga_movimenti.valuta < l_data_inizio_memorizzazione Then l_data_inizio_memorizzazione = la_riga_movimenti.valuta
        m_saldo_finale_movimenti = m_saldo_finale_movimenti + la_riga_movimenti.avere - la_riga_movimenti.dare
      Next
    End If
    ' Adding the opening balance last makes saldo finale = saldo iniziale + Σ(avere − dare) in
    ' both branches. For example, an opening balance of 1,000 plus movements netting -300 gives
    ' 700.
    m_saldo_finale_movimenti += m_saldo_iniziale_movimenti
    m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
    m_dati_movimenti_valid = True

    '----- INIZIALIZZA LISTA TEORICA DI SCALARE -----
    'riempie la consistenza di scalare nuova
    Flush_liste_scalare()
    'trova l'indice dell'ultima data precedente alla data di fine memorizzazione
    comparatore.data_confronto = l_data_inizio_memorizzazione
    ' comparatore.data_confronto is read by the predicate. It must be set right before each
    ' FindLastIndex, because every later search overwrites it.
    l_index_fine_memorizzazione = p_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalarePrecedente)

    'trova l'indice nell'elenco del conto corrispondente alla data (o subito seguente - se e solo se NON è una fine contabile)
    'di inizio contabile del trimestre e crea, dopo averlo memorizzato il residuo postergato del conto
    'anche se la data ha superato l'inizio trimestre
    If l_data_inizio_memorizzazione > data_inizio_contabile(m_anno, m_quarto) Then

      ' Movements start after this quarter's accounting start. The account row found for that
      ' start is copied and redated to the accounting start as the quarter's opening carry-over.
      ' If no row qualifies, the index is -1 and the copy below starts from row 0.
      comparatore.data_confronto = data_inizio_contabile(m_anno, m_quarto)
      l_index_me = p_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
      If l_index_me >= 0 Then
        Dim riga As riga_scalare

        'memorizza il residuo postergato del conto precedente
        riga = p_lista_scalare(l_index_me).Clone
        riga.SetEditableData(data_inizio_contabile(m_anno, m_quarto), riga.saldi, "Ripresa saldo trimestrale")
        m_lista_scalare.Add(riga)
        riga = Nothing
      End If

      'ha già imparato tutto
      l_index_fine_memorizzazione = l_index_me

    Else
      ' Movements start on or before this quarter's accounting start. The residui belong to the
      ' accounting quarter of that first date and are shown only in "calcolo da txt".
      Trova_trimestre_contabile(l_data_inizio_memorizzazione, l_anno_inizio_contabile, l_quarto_inizio_contabile)

      ' When the first date falls exactly on an accounting start, no residui are built. Only the
      ' rows after l_index_fine_memorizzazione go into the quarter.
      If l_data_inizio_memorizzazione > data_inizio_contabile(l_anno_inizio_contabile, l_quarto_inizio_contabile) Then

        comparatore.data_confronto = data_inizio_contabile(l_anno_inizio_contabile, l_quarto_inizio_contabile)
        l_index_me = p_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        If l_index_me >= 0 Then
          Dim riga As riga_scalare

          'memorizza il residuo postergato del conto precedente
          riga = p_lista_scalare(l_index_me).Clone
          riga.SetEditableData(dati_trimestre.data_inizio_contabile(l_anno_inizio_contabile, l_quarto_inizio_contabile), riga.saldi, "Ripresa saldo trimestrale")
          m_residui_scalare.Add(riga)
          riga = Nothing
        End If
        ' Residui cover the rows after the carry-over row up to the storage end index. They are
        ' clones, so the account list is left untouched.
        For l_index_conto = l_index_me + 1 To l_index_fine_memorizzazione
          m_residui_scalare.Add(p_lista_scalare(l_index_conto).Clone)
        Next
        'la data di inizio memorizzazione è nel quarto trimestre
        'e subsequenti, ma una data precedente alla data di inizio contabile
      End If

    End If

    'riempie la lista dei nuovi dati del conto
    For l_index_me = l_index_fine_memorizzazione + 1 To p_lista_scalare.Count - 1
      ' Every account row after the storage end goes into the quarter. Rows past the quarter end
      ' are dropped later by Finalizza_conto.
      m_lista_scalare.Add(p_lista_scalare(l_index_me).Clone)
    Next

    'inserisce i movimenti di ripresa trimestrale se necessario
    If m_residui_scalare.Count > 0 Then
      If m_lista_scalare.Count > 0 Then
        ' Residui get their carry-over rows up to the first date of the quarter's own list. They
        ' fall back to their own last date when the quarter list is empty.
        Inserisci_riprese_trimestrali(m_residui_scalare, m_lista_scalare(0).valuta)
      Else
        Inserisci_riprese_trimestrali(m_residui_scalare, m_residui_scalare.Item(m_residui_scalare.Count - 1).valuta)
      End If
    End If
    ' Carry-over rows for the quarter list itself run up to this quarter's solar end.
    If m_lista_scalare.Count > 0 Then Inserisci_riprese_trimestrali(m_lista_scalare, data_fine_solare(m_anno, m_quarto))
    ' Conversion runs after all carry-over rows are inserted, so every row is in the same
    ' currency. The copies taken from the account list are treated as euro.
    If m_tipo_valuta = VALUTA_LIRE Then
      Riga_scalare.Converti_Euro2Lira(m_lista_scalare)
      Riga_scalare.Converti_Euro2Lira(m_residui_scalare)
    End If
    m_dati_scalare_valid = True

    'finalizza il conto scalare tenendo conto dei movimenti postergati
    If Not dati_trimestre.Finalizza_conto(p_global_lista_movimenti, _
                                          m_lista_scalare, _
                                          m_postergati_scalare, _
                                          data_fine_solare(m_anno, m_quarto), _
                                          m_tipo_valuta, _
                                          m_residui_scalare) Then

      ' On failure both lists are flushed and the quarter stays inconsistent, so
      ' NecessitaAggiornamento keeps asking for a refresh.
      Flush_lista_movimenti()
      Flush_liste_scalare()
      m_consistente = False
      Return False
    End If

    'il conto è ora consistente
    m_consistente = True

    Return True
  End Function

  ''' <summary>
  ''' For each solar quarter end from the first row's quarter up to riferimento_finale (excluded), a
  ''' copy of the row found for that end is inserted right after it, dated on the end, as "Ripresa
  ''' saldo trimestrale". This lets the interest split at every quarter boundary. The list is
  ''' changed in place.
  ''' </summary>
  Public Shared Sub Inserisci_riprese_trimestrali(ByRef l_lista_scalare As List(Of riga_scalare), _
                                                  ByVal riferimento_finale As DateTime)

    Dim l_data_max As DateTime
    Dim l_index_scalare As Integer

    Dim l_anno_max As Integer
    Dim l_quarto_max As Byte

    If l_lista_scalare.Count > 0 Then
      'trova la data ridondante da inserire
      Trova_trimestre_solare(l_lista_scalare(0).valuta, l_anno_max, l_quarto_max)
      'il ciclo successivo è scelto tenendo conto
      'del fatto che il pre-inserimento è stato fatto con la riferimento_finale
      l_data_max = data_fine_solare(l_anno_max, l_quarto_max)
      ' The loop stops when the quarter end reaches riferimento_finale. The caller has already
      ' fixed the last boundary through riferimento_finale.
      While l_data_max < riferimento_finale

        'trova l'ultima data antecedente na nonuguale a quella nuova e
        'aggiunge in coda quella scoperto una riga con una data successiva alla data appena trivata
        comparatore.data_confronto = l_data_max
        l_index_scalare = l_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        ' If the row found is already the last one, no later row needs a carry-over, and the loop
        ' ends early.
        If l_index_scalare = l_lista_scalare.Count - 1 Then Exit While
        ' A carry-over is added only when the row found is dated before the quarter end. A row
        ' already on that date needs none, which avoids duplicates.
        If l_lista_scalare(l_index_scalare).valuta < l_data_max Then
          Dim riga As riga_scalare
          riga = l_lista_scalare(l_index_scalare).Clone
          riga.SetEditableData(l_data_max, riga.saldi, "Ripresa saldo trimestrale")
          l_lista_scalare.Insert(l_index_scalare + 1, riga)
          riga = Nothing
        End If

        'aggiorna gli indici
        If l_quarto_max = 4 Then
          l_quarto_max = 1
          l_anno_max = l_anno_max + 1
        Else
          l_quarto_max = l_quarto_max + 1
        End If
        l_data_max = data_fine_solare(l_anno_max, l_quarto_max)

      End While

    End If

  End Sub
  ''' <summary>
  ''' Closes the scalare at p_data_fine. It sums the postponed movements, warns if the balances do
  ''' not match, drops the rows after the quarter end, and then fills in days and numbers for every
  ''' row, walking backwards. It always rebuilds giorni, debitori and creditori, so any values
  ''' already in the rows are replaced.
  ''' </summary>
  Public Shared Function Finalizza_conto(ByVal p_lista_movimenti As List(Of riga_movimenti), _
                                         ByRef p_lista_scalare As List(Of riga_scalare), _
                                         ByRef p_postergati_scalare As Long, _
                                         ByVal p_data_fine As DateTime, _
                                         ByVal p_tipo_valuta As Byte, _
                               Optional ByRef p_residui_scalare As List(Of riga_scalare) = Nothing) As Boolean

    Dim riga As riga_movimenti
    Dim discrepanza As Long
    Dim l_index_scalare As Integer
    Dim l_index_scalare_fine As Integer

    Dim postergati As Boolean = False
    Dim l_giorni As Integer

    'Verifica il saldo postergato di scalare
    p_postergati_scalare = 0
    ' Postponed balance is the sum of avere minus dare of the movements with valuta after
    ' p_data_fine. For example, +500 and -200 dated after the end give 300. It is summed before
    ' conversion, so the movements are expected in euro.
    For Each riga In p_lista_movimenti
      If riga.valuta > p_data_fine Then
        p_postergati_scalare = p_postergati_scalare + riga.avere - riga.dare
      End If
    Next
    'lo rende coerente con il tipo_valuta in uso
    If p_tipo_valuta = VALUTA_LIRE Then Riga_scalare.Converti_Euro2Lira(p_postergati_scalare)

    'test conissione scalare/movimenti
    comparatore.data_confronto = p_data_fine
    'ricerca l'indice di fine trimestre
    l_index_scalare_fine = p_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)

    'identifica il saldo teorico di scalare
    If l_index_scalare_fine >= 0 And l_index_scalare_fine < p_lista_scalare.Count - 1 Then

      'verifica che il saldo a data fine da scalare a mano coincida con quello ottenuto dai movimenti
      'se la data_fine viene usata in modalità estesa allora la data qui considerata termina alla seguente data inizio trimestre meno un giorno
      discrepanza = Math.Abs((p_lista_scalare(l_index_scalare_fine).saldi + p_postergati_scalare) - p_lista_scalare(p_lista_scalare.Count - 1).saldi)
      'si definisce una soglia di discrepanza tollerabile per ciascuna valuta
      If (p_tipo_valuta = VALUTA_LIRE And discrepanza > TOLLERANZA_LIRE) Or (p_tipo_valuta = VALUTA_EURO And discrepanza > TOLLERANZA_EURO) Then
        MsgBox("E' stata riscontrata una discrepanza tra la valuta postergata del conto scalare e quella dei movimenti del trimestre aggiornato.", MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
      End If

    Else
      'non fa assolutamente niente
      'il confronto non è possibile e quindi non scatta il messaggio di avviso
    End If

    'togliere tutte le righe con data successiva
    'l'ultima data utile
    'ed espungerle dall'elenco scalare
    Dim data_fine As Date = p_data_fine

    'elimina la parte successiva di scalare
    For l_index_scalare = p_lista_scalare.Count - 1 To l_index_scalare_fine + 1 Step -1
      ' Rows after the quarter-end index are removed one by one from the tail. If any of them
      ' carried a bank or usury adjustment, a message is shown afterwards, because those
      ' adjustments are lost with the row.
      If Not p_lista_scalare(l_index_scalare).rettifica_banca = 0 Or Not p_lista_scalare(l_index_scalare).rettifica_ricalcolo = 0 Then
        postergati = True
      End If
      p_lista_scalare.RemoveAt(l_index_scalare)
    Next

    'finalizza data e giorni
    For l_index_scalare = p_lista_scalare.Count - 1 To 0 Step -1
      ' Days run from this row's valuta to the following row's valuta, or to p_data_fine for the
      ' last row. For example, rows on 10 and 25 March with the end on 31 March get 15 and 6 days.
      ' A saldo of -1,000 over 15 days gives debitori 15,000 and creditori 0.
      l_giorni = 0 - (p_lista_scalare(l_index_scalare).valuta.Subtract(data_fine).Days)
      If p_lista_scalare(l_index_scalare).saldi >= 0 Then
        p_lista_scalare(l_index_scalare).SetNonEditableData( _
        l_giorni, 0, l_giorni * p_lista_scalare(l_index_scalare).saldi)
      Else
        p_lista_scalare(l_index_scalare).SetNonEditableData( _
        l_giorni, -l_giorni * p_lista_scalare(l_index_scalare).saldi, 0)
      End If
      ' data_fine carries the current row's valuta into the next step. When the residui are
      ' processed below, their last row counts its days up to the first row of the main list, not
      ' up to p_data_fine.
      data_fine = p_lista_scalare(l_index_scalare).valuta
    Next

    'finalizza data e giorni dei residui
    If Not IsNothing(p_residui_scalare) Then
      ' Residui are processed after the main list on purpose, so that the residui chain links to
      ' the main list's first date. If the main list is empty, they run up to p_data_fine.
      For l_index_scalare = p_residui_scalare.Count - 1 To 0 Step -1
        l_giorni = 0 - (p_residui_scalare(l_index_scalare).valuta.Subtract(data_fine).Days)
        If p_residui_scalare(l_index_scalare).saldi >= 0 Then
          p_residui_scalare(l_index_scalare).SetNonEditableData( _
          l_giorni, 0, l_giorni * p_residui_scalare(l_index_scalare).saldi)
        Else
          p_residui_scalare(l_index_scalare).SetNonEditableData( _
          l_giorni, -l_giorni * p_residui_scalare(l_index_scalare).saldi, 0)
        End If
        data_fine = p_residui_scalare(l_index_scalare).valuta
      Next
    End If

    'eventuale messaggio su alterazione delle rettifiche posteriori
    If postergati Then MsgBox("Alcuni movimenti postergati del trimestre aggiornato presentavano delle rettifiche alle operazioni che non sono più riportate nel conto scalare.", MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)

    Return True
  End Function
  ''' <summary>
  ''' Recomputes only the last row's days and numbers, up to data_finale, with the same sign split
  ''' as Finalizza_conto.
  ''' </summary>
  Public Shared Sub Ultimo_giorno_finale(ByRef p_lista_scalare As List(Of riga_scalare), _
                                         ByVal data_finale As DateTime, _
                                Optional ByVal l_stringa_chiusura As String = "")
    Dim giorni As Integer

    If Not IsNothing(p_lista_scalare) AndAlso p_lista_scalare.Count > 0 Then
      'crea l'ultima riga (solo il numero di giorni)
      giorni = 0 - (p_lista_scalare(p_lista_scalare.Count - 1).valuta.Subtract(data_finale).Days)
      If p_lista_scalare(p_lista_scalare.Count - 1).saldi >= 0 Then
        p_lista_scalare(p_lista_scalare.Count - 1).SetNonEditableData( _
        giorni, 0, giorni * p_lista_scalare(p_lista_scalare.Count - 1).saldi)
      Else
        p_lista_scalare(p_lista_scalare.Count - 1).SetNonEditableData( _
        giorni, -giorni * p_lista_scalare(p_lista_scalare.Count - 1).saldi, 0)
      End If
    End If

    ' The note is written only when a closing string is given.
    If Not String.IsNullOrEmpty(l_stringa_chiusura) AndAlso Not IsNothing(p_lista_scalare) AndAlso p_lista_scalare.Count > 0 Then p_lista_scalare(p_lista_scalare.Count - 1).SetEditableNotaOnly(l_stringa_chiusura)

  End Sub
  ''' <summary>
  ''' Sets the availability date of every movement. With movement input it is computed from data,
  ''' valuta and description. With scalare input it equals the valuta (0) or the operation date
  ''' (other values).
  ''' </summary>
  Public Shared Sub AggiornaDataDisponibilità(ByVal p_lista_movimenti As List(Of riga_movimenti), _
                                              ByVal p_trimestre As dati_trimestre)

    Dim index As Integer
    'operazioni aggiunte in un giorno di "non disponibilità" risentono automaticamente di un slittamento di un giorno della data disponibilità
    'successivamente la data può essere modificata a piacere
    'calcolo della data disponibilità in inserzione senza scalare
    If p_trimestre.tipo_inserimento = INS_MOVIMENTI Then
      'in queste operazioni la data disponibilità è calcolata automaticamente dell'applicazione
      For index = 0 To p_lista_movimenti.Count - 1
        p_lista_movimenti(index).SetNonEditableData(Riga_movimenti.CalcolaDataDisponibilità(p_lista_movimenti(index).data, _
                                                                                            p_lista_movimenti(index).valuta, _
                                                                                            p_lista_movimenti(index).descrizione))
      Next
      'calcolo della data disponibilità in inserzione con scalare
      'caso 1: uguale a data valuta
    ElseIf p_trimestre.data_disponibilità_scalare = 0 Then
      'in queste operazioni la data disponibilità è uguale alla data valuta (default)
      For index = 0 To p_lista_movimenti.Count - 1
        p_lista_movimenti(index).SetNonEditableData(p_lista_movimenti(index).valuta)
      Next
      'calcolo della data disponibilità in inserzione con scalare
      'caso 2: uguale a data dell'operazione
    Else
      'in queste operazioni la data disponibilità è uguale alla data dell'operazione
      For index = 0 To p_lista_movimenti.Count - 1
        p_lista_movimenti(index).SetNonEditableData(p_lista_movimenti(index).data)
      Next
    End If


  End Sub
#End Region

#Region "FUNZIONI DI CONSISTENZA DEL TRIMESTRE"
  ''' <summary>
  ''' Brings the quarter up to date before switching the input type. If the refresh fails, the type
  ''' is left unchanged and False is returned.
  ''' </summary>
  Public Function CambiaTipoInserimento(ByVal lconto As dati_conto) As Boolean
    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CambiaTipoInserimento(): This object has been disposed.")

    'rende consistente il conto da messo
    If NecessitaAggiornamento(Me, lconto) Then
      If Not lconto.AggiornaConto(m_anno, m_quarto, True, False) Then
        'DEVE AVERE FLAGGATO LO STATO DI INCONSISTENZA INSIEME ALLE LISTE INVALIDATE
        'PER UN EVENTUALE ELABORAZIONE SUCCESSIVA, RICOMINCIANDO DAL MESSAGGIO DI AGGIORNAMENTO
        m_consistente = False

        Return False
      End If
    End If

    ' Only 0 and 1 are toggled; any other value is left as it is.
    If m_tipo_inserimento = INS_MOVIMENTI Then
      m_tipo_inserimento = INS_SCALARE
    ElseIf m_tipo_inserimento = INS_SCALARE Then
      m_tipo_inserimento = INS_MOVIMENTI
    End If

    Return True
  End Function
  ''' <summary>
  ''' Flips the whole quarter between lire (0) and euro (1). Every stored amount is converted in the
  ''' direction given by the current m_tipo_valuta, which is updated only at the very end.
  ''' </summary>
  Public Function CambiaValuta() As Boolean
    Dim l_debitori As Long    'variabile temporanea di tipo long
    Dim l_creditori As Long    'variabile temporanea di tipo long
    Dim lindex As Integer 'indice per scorrere le liste

    'se l'oggetto è stato distrutto solleva un'eccezione
    If disposed Then Throw New ObjectDisposedException(Me.GetType().ToString, "dati_trimestre.CambiaValuta(): This object has been disposed.")

    ' Movements are converted only when valid, but the opening balance and the expenses are
    ' converted in every case.
    If m_tipo_valuta = VALUTA_LIRE Then

      '----- MODIFICA LISTA DI MOVIMENTI -----
      'movimenti esistono sempre, viceversa scalare può essere non disponibile
      If m_dati_movimenti_valid Then Riga_movimenti.Converti_Lira2Euro(m_lista_movimenti)

      '----- MODIFICA SALDO INIZIALE DELLA CONTABILITA' A SCALARE -----
      Riga_movimenti.Converti_Lira2Euro(m_saldo_iniziale_movimenti)
      Riga_movimenti.Converti_Lira2Euro(m_saldo_finale_movimenti)

      '----- MODIFICA DATI DELLA CONTABILITA' A SCALARE -----
      riga_movimenti.Converti_Lira2Euro(m_spese_no_ricalcolo)
      riga_movimenti.Converti_Lira2Euro(m_spese_usura)

      '----- MODIFICA SCALARE E RESIDUI -----
      If m_dati_scalare_valid Then

        Riga_scalare.Converti_Lira2Euro(m_lista_scalare)
        Riga_scalare.Converti_Lira2Euro(m_residui_scalare)

        'ricostruisce i campi che dipendono dai giorni (lasciati inalterati)
        If m_consistente Then
          ' List conversion leaves the day-based numbers as they were, so debitori and creditori
          ' are converted here one row at a time while keeping giorni. This is needed only when
          ' the rows have already been finalized.
          For lindex = 0 To m_lista_scalare.Count - 1
            l_debitori = m_lista_scalare(lindex).debitori
            l_creditori = m_lista_scalare(lindex).creditori
            Riga_scalare.Converti_Lira2Euro(l_debitori)
            Riga_scalare.Converti_Lira2Euro(l_creditori)
            m_lista_scalare(lindex).SetNonEditableData( _
                m_lista_scalare(lindex).giorni, _
                l_debitori, _
                l_creditori)
          Next

          For lindex = 0 To m_residui_scalare.Count - 1
            l_debitori = m_residui_scalare(lindex).debitori
            l_creditori = m_residui_scalare(lindex).creditori
            Riga_scalare.Converti_Lira2Euro(l_debitori)
            Riga_scalare.Converti_Lira2Euro(l_creditori)
            m_residui_scalare(lindex).SetNonEditableData( _
                m_residui_scalare(lindex).giorni, _
                l_debitori, _
                l_creditori)
          Next
        End If

        ' The postponed balance is converted only when it is not zero; zero is the same in both
        ' currencies.
        If Not m_postergati_scalare = 0 Then Riga_scalare.Converti_Lira2Euro(m_postergati_scalare)
      End If


    Else

      '----- MODIFICA LISTA DI MOVIMENTI -----
      'movimenti esistono sempre, viceversa scalare può essere non disponibile
      If m_dati_movimenti_valid Then
        Riga_movimenti.Converti_Euro2Lira(m_lista_movimenti)
      End If

      '----- MODIFICA SALDO INIZIALE DELLA CONTABILITA' A SCALARE -----
      Riga_movimenti.Converti_Euro2Lira(m_saldo_iniziale_movimenti)
      Riga_movimenti.Converti_Euro2Lira(m_saldo_finale_movimenti)

      '----- MODIFICA DATI DELLA CONTABILITA' A SCALARE -----
      riga_movimenti.Converti_Euro2Lira(m_spese_no_ricalcolo)
      riga_movimenti.Converti_Euro2Lira(m_spese_usura)

      'MODIFICA LA SCALARE
      If m_dati_scalare_valid Then

        Riga_scalare.Converti_Euro2Lira(m_lista_scalare)
        Riga_scalare.Converti_Euro2Lira(m_residui_scalare)

        'ricostruisce i campi che dipendono dai giorni (lasciati inalterati)
        If m_consistente Then
          For lindex = 0 To m_lista_scalare.Count - 1
            l_debitori = m_lista_scalare(lindex).debitori
            l_creditori = m_lista_scalare(lindex).creditori
            Riga_scalare.Converti_Euro2Lira(l_debitori)
            Riga_scalare.Converti_Euro2Lira(l_creditori)
            m_lista_scalare(lindex).SetNonEditableData( _
                     m_lista_scalare(lindex).giorni, _
                     l_debitori, _
                     l_creditori)
          Next

          For lindex = 0 To m_residui_scalare.Count - 1
            l_debitori = m_residui_scalare(lindex).debitori
            l_creditori = m_residui_scalare(lindex).creditori
            Riga_scalare.Converti_Euro2Lira(l_debitori)
            Riga_scalare.Converti_Euro2Lira(l_creditori)
            m_residui_scalare(lindex).SetNonEditableData( _
                     m_residui_scalare(lindex).giorni, _
                     l_debitori, _
                     l_creditori)
          Next
        End If

        If Not m_postergati_scalare = 0 Then Riga_scalare.Converti_Euro2Lira(m_postergati_scalare)
      End If

    End If


    '----- MODIFICA COMPETENZE CARTACEE -----
    If m_tipo_valuta = VALUTA_LIRE Then
      ' Condition and paper lists are converted whenever they exist, whatever their validity.
      If Not IsNothing(m_lista_tassi_debito) Then
        Riga_condizioni_competenza.Converti_Lira2Euro(m_lista_tassi_debito)
      End If
      If Not IsNothing(m_lista_tassi_credito) Then
        Riga_condizioni_competenza.Converti_Lira2Euro(m_lista_tassi_credito)
      End If
      If Not IsNothing(m_lista_CMS) Then
        Riga_condizioni_competenza.Converti_Lira2Euro(m_lista_CMS)
      End If
      If Not IsNothing(m_lista_competenze_cartacee) Then
        Riga_movimenti.Converti_Lira2Euro(m_lista_competenze_cartacee)
      End If
    Else
      If Not IsNothing(m_lista_tassi_debito) Then
        Riga_condizioni_competenza.Converti_Euro2Lira(m_lista_tassi_debito)
      End If
      If Not IsNothing(m_lista_tassi_credito) Then
        Riga_condizioni_competenza.Converti_Euro2Lira(m_lista_tassi_credito)
      End If
      If Not IsNothing(m_lista_CMS) Then
        Riga_condizioni_competenza.Converti_Euro2Lira(m_lista_CMS)
      End If
      If Not IsNothing(m_lista_competenze_cartacee) Then
        Riga_movimenti.Converti_Euro2Lira(m_lista_competenze_cartacee)
      End If
    End If

    '-------------------------
    '----- CALCOLO BANCA -----
    '-------------------------
    If m_competenze_calcolo_banca_valide Then
      ' Computed interest is converted only while it is flagged valid. Invalid lists are rebuilt
      ' by the next calculation anyway.
      If m_tipo_valuta = VALUTA_LIRE Then
        If Not IsNothing(m_lista_competenze_calcolo_banca) Then
          dati_competenze.Converti_Lira2Euro(m_lista_competenze_calcolo_banca)
        End If
        If Not IsNothing(m_competenza_globale_DebCMS_calcolo_banca) Then
          dati_competenze.Converti_Lira2Euro(m_competenza_globale_DebCMS_calcolo_banca)
        End If
        If Not IsNothing(m_competenza_globale_Cred_calcolo_banca) Then
          dati_competenze.Converti_Lira2Euro(m_competenza_globale_Cred_calcolo_banca)
        End If
      Else
        If Not IsNothing(m_lista_competenze_calcolo_banca) Then
          dati_competenze.Converti_Euro2Lira(m_lista_competenze_calcolo_banca)
        End If
        If Not IsNothing(m_competenza_globale_DebCMS_calcolo_banca) Then
          dati_competenze.Converti_Euro2Lira(m_competenza_globale_DebCMS_calcolo_banca)
        End If
        If Not IsNothing(m_competenza_globale_Cred_calcolo_banca) Then
          dati_competenze.Converti_Euro2Lira(m_competenza_globale_Cred_calcolo_banca)
        End If
      End If
    End If

    '--------------------------
    '----- RICALCOLO USURA -----
    '--------------------------
    If m_competenze_ricalcolo_valide Then
      If m_tipo_valuta = VALUTA_LIRE Then
        If Not IsNothing(m_lista_competenze_ricalcolo) Then
          dati_competenze.Converti_Lira2Euro(m_lista_competenze_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_Deb_ricalcolo) Then
          dati_competenze.Converti_Lira2Euro(m_competenza_globale_Deb_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_CMS_ricalcolo) Then
          dati_competenze.Converti_Lira2Euro(m_competenza_globale_CMS_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_Cred_ricalcolo) Then
          dati_competenze.Converti_Lira2Euro(m_competenza_globale_Cred_ricalcolo)
        End If
      Else
        If Not IsNothing(m_lista_competenze_ricalcolo) Then
          dati_competenze.Converti_Euro2Lira(m_lista_competenze_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_Deb_ricalcolo) Then
          dati_competenze.Converti_Euro2Lira(m_competenza_globale_Deb_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_CMS_ricalcolo) Then
          dati_competenze.Converti_Euro2Lira(m_competenza_globale_CMS_ricalcolo)
        End If
        If Not IsNothing(m_competenza_globale_Cred_ricalcolo) Then
          dati_competenze.Converti_Euro2Lira(m_competenza_globale_Cred_ricalcolo)
        End If
      End If
    End If

    '----- MODIFICA DATI USURA TRIMESTRALI -----
    If m_tipo_valuta = VALUTA_LIRE And dati_usura_calcolo_banca.tipo_valuta = VALUTA_LIRE Then
      ' Usury data carry their own currency flag. They are converted only while they still match
      ' the quarter's old currency, so data already moved are not converted twice.
      Aggiorna_valuta_dati_usura_calcolo_banca(VALUTA_EURO)
    ElseIf m_tipo_valuta = VALUTA_EURO And dati_usura_calcolo_banca.tipo_valuta = VALUTA_EURO Then
      Aggiorna_valuta_dati_usura_calcolo_banca(VALUTA_LIRE)
    End If

    If m_tipo_valuta = VALUTA_LIRE And dati_usura_ricalcolo.tipo_valuta = VALUTA_LIRE Then
      Aggiorna_valuta_dati_usura_ricalcolo(VALUTA_EURO)
    ElseIf m_tipo_valuta = VALUTA_EURO And dati_usura_ricalcolo.tipo_valuta = VALUTA_EURO Then
      Aggiorna_valuta_dati_usura_ricalcolo(VALUTA_LIRE)
    End If

    ' ----- MODIFICA LA VALUTA -----
    If m_tipo_valuta = VALUTA_LIRE Then
      ' The flip must come last: every branch above reads the old value to choose the direction.
      m_tipo_valuta = VALUTA_EURO
    ElseIf m_tipo_valuta = VALUTA_EURO Then
      m_tipo_valuta = VALUTA_LIRE
    End If

    Return True
  End Function
#End Region

#Region "FUNZIONI DI GESTIONE DEL TIPO DI DATA SCALARE"
  ''' <summary>
  ''' Display texts. The TryParse functions below also match them, so changing a text changes what
  ''' Load accepts.
  ''' </summary>
  Public Shared Function data_scalare2stringa(ByVal tipo_data As tipo_data_scalare) As String

    If tipo_data = tipo_data_scalare.data_valuta Then
      Return "Data valuta"
    ElseIf tipo_data = tipo_data_scalare.inizio_trimestre Then
      Return "Inizio trimestre"
    ElseIf tipo_data = tipo_data_scalare.centro_trimestre Then
      Return "Centro trimestre"
    ElseIf tipo_data = tipo_data_scalare.data_specifica Then
      Return "Data specifica"
    Else
      Throw New NotSupportedException("dati_trimestre.data_scalare2stringa(): Unknown tipo data scalare type.")
    End If

  End Function
  Public Shared Function tipo_data_scalare_TryParse(ByVal instr As String, ByRef descrizione As tipo_data_scalare) As Boolean
    Dim lista_stati As Array
    Dim stato As Object
    Dim index As Integer

    'estrae la lista delle possibili tipo data scalare
    lista_stati = [Enum].GetValues(GetType(tipo_data_scalare))

    'tenta la conversione diretta
    If Integer.TryParse(instr, index) Then

      ' A number is accepted as a position in GetValues and stored as the enum value. The enum
      ' values must therefore run 0, 1, 2… without gaps.
      If index >= lista_stati.GetLowerBound(0) AndAlso index <= lista_stati.GetUpperBound(0) Then
        descrizione = index
        Return True
      Else
        Return False
      End If

    Else

      ' Names match either the enum name or the display text, ignoring case. The position found is
      ' stored as the value.
      index = 0
      For Each stato In lista_stati
        If String.Compare(stato.ToString, instr, True) = 0 OrElse _
           String.Compare(data_scalare2stringa(CType(stato, tipo_data_scalare)), instr, True) = 0 Then

          descrizione = index
          Return True
        End If
        index = index + 1
      Next
      Return False

    End If

  End Function

#End Region

#Region "FUNZIONI DI GESTIONE DEL TIPO DI LIQUIDAZIONE ANTERGATA"
  Public Shared Function elenco_tipo_liquidazione_antergata() As Array
    Dim lista_stati As Array
    Dim elenco_stati As Array
    Dim lbound As Integer

    'estrae la lista delle possibili tipo liquidazione antergata
    lista_stati = [Enum].GetValues(GetType(tipo_liquidazione_antergata))

    'crea l'array delle possibili liquidazioni antergate
    elenco_stati = Array.CreateInstance(GetType(String), lista_stati.GetUpperBound(0) + 1)

    ' The display array is indexed by position in GetValues, under the same gap-free assumption.
    For lbound = lista_stati.GetLowerBound(0) To lista_stati.GetUpperBound(0)
      elenco_stati.SetValue(liquidazione2stringa(CType(lista_stati.GetValue(lbound), tipo_liquidazione_antergata)), lbound)
    Next

    Return elenco_stati
  End Function
  ''' <summary>
  ''' Display text for each settlement type. An unknown value throws.
  ''' </summary>
  Public Shared Function liquidazione2stringa(ByVal tipo_liquidazione As tipo_liquidazione_antergata) As String

    If tipo_liquidazione = tipo_liquidazione_antergata.non_liquidare Then
      Return "Non liquidare"
    ElseIf tipo_liquidazione = tipo_liquidazione_antergata.saldo_precedenti Then
      Return "Saldo precedenti"
    ElseIf tipo_liquidazione = tipo_liquidazione_antergata.solo_guadagno_banca Then
      Return "Solo guadagno banca"
    ElseIf tipo_liquidazione = tipo_liquidazione_antergata.solo_guadagno_cliente Then
      Return "Solo guadagno cliente"
    ElseIf tipo_liquidazione = tipo_liquidazione_antergata.aggiungi_sempre Then
      Return "Aggiungi sempre"
    Else
      Throw New NotSupportedException("dati_trimestre.liquidazione2stringa(): Unknown liquidazione type.")
    End If

  End Function
  Public Shared Function tipo_liquidazione_antergata_TryParse(ByVal instr As String, ByRef descrizione As tipo_liquidazione_antergata) As Boolean
    Dim lista_stati As Array
    Dim stato As Object
    Dim index As Integer

    'estrae la lista delle possibili tipo liquidazione antergata
    lista_stati = [Enum].GetValues(GetType(tipo_liquidazione_antergata))

    'tenta la conversione diretta
    If Integer.TryParse(instr, index) Then

      If index >= lista_stati.GetLowerBound(0) AndAlso index <= lista_stati.GetUpperBound(0) Then
        descrizione = index
        Return True
      Else
        Return False
      End If

    Else

      index = 0
      For Each stato In lista_stati
        If String.Compare(stato.ToString, instr, True) = 0 OrElse _
           String.Compare(liquidazione2stringa(CType(stato, tipo_liquidazione_antergata)), instr, True) = 0 Then

          descrizione = index
          Return True
        End If
        index = index + 1
      Next
      Return False

    End If

  End Function


#End Region

#Region "FUNZIONI DI GESTIONE DEI SALDI DI CALCOLO DI CMS DEL TRIMESTRE"
  Public Shared Function elenco_tipo_saldi_CMS() As Array
    Dim lista_stati As Array
    Dim elenco_stati As Array
    Dim lbound As Integer

    'estrae la lista delle possibili tipo saldi CMS
    lista_stati = [Enum].GetValues(GetType(tipo_saldi_CMS))

    'crea l'array delle possibili saldi CMS
    elenco_stati = Array.CreateInstance(GetType(String), lista_stati.GetUpperBound(0) + 1)
    For lbound = lista_stati.GetLowerBound(0) To lista_stati.GetUpperBound(0)
      elenco_stati.SetValue(saldiCMS2stringa(CType(lista_stati.GetValue(lbound), tipo_saldi_CMS)), lbound)
    Next

    Return elenco_stati
  End Function
  ''' <summary>
  ''' Display text for each CMS balance type. An unknown value throws.
  ''' </summary>
  Public Shared Function saldiCMS2stringa(ByVal tipo_saldi As tipo_saldi_CMS) As String

    If tipo_saldi = tipo_saldi_CMS.valuta_scalare Then
      Return "Valuta scalare"
    ElseIf tipo_saldi = tipo_saldi_CMS.prima_avere Then
      Return "Prima avere"
    ElseIf tipo_saldi = tipo_saldi_CMS.prima_dare Then
      Return "Prima dare"
    Else
      Throw New NotSupportedException("dati_trimestre.saldiCMS2stringa(): Unknown saldo_CMS type.")
    End If

  End Function
  Public Shared Function tipo_saldi_CMS_TryParse(ByVal instr As String, ByRef descrizione As tipo_saldi_CMS) As Boolean
    Dim lista_stati As Array
    Dim stato As Object
    Dim index As Integer

    'estrae la lista delle possibili saldi di calcolo di CMS
    lista_stati = [Enum].GetValues(GetType(tipo_saldi_CMS))

    'tenta la conversione diretta
    If Integer.TryParse(instr, index) Then

      If index >= lista_stati.GetLowerBound(0) AndAlso index <= lista_stati.GetUpperBound(0) Then
        descrizione = index
        Return True
      Else
        Return False
      End If

    Else

      index = 0
      For Each stato In lista_stati
        If String.Compare(stato.ToString, instr, True) = 0 OrElse _
           String.Compare(saldiCMS2stringa(CType(stato, tipo_saldi_CMS)), instr, True) = 0 Then

          descrizione = index
          Return True
        End If
        index = index + 1
      Next
      Return False

    End If

  End Function

#End Region

#Region "FUNZIONI DI GESTIONE DEI CARICAMENTI SU FILE DI TESTO DEL PERIODO"

  'funzioni di caricamento dei dati trimestrali
  Public Function Load(ByVal fileReader As StreamReader, _
                       ByVal versione As TIPO_VERSIONE_FILE, _
                       ByVal numeric As Boolean, _
              Optional ByVal logFileWriter As StreamWriter = Nothing, _
              Optional ByRef row_index As Long = 0) As Boolean

    ' Reads one quarter line by line in the fixed order written by Save. It stops with False and a
    ' log line at the first missing or invalid field. Rows that fail their own checks are logged
    ' and skipped without stopping the load.
    Dim l_stringa As String
    Dim l_message As String = ""
    Dim l_notifica As String
    Dim l_riga_saltata As String
    Dim riga_valida As Boolean = True
    Dim data_inizio As DateTime
    Dim data_fine As DateTime
    Dim count As Integer
    Dim aliquota As Double
    Dim row_scalare As riga_scalare
    Dim row_movimento As riga_movimenti
    Dim l_tipo_rimessa As tipo_rimessa

    Try

      '----- FLUSHA GLI STATI INTERNI -----
      Flush_liste_scalare()
      Flush_lista_movimenti()
      Flush_liste_costi()
      Flush_lista_competenze_cartacee()
      FlushScalareBindingLists()
      FlushMovimentiBindingList()
      FlushCostiBindingLists()
      FlushCompetenzeCartaceeBindingList()
      Reset_competenze_calcolo_banca()
      Reset_competenze_ricalcolo()


      '----- INIZIALIZZA PARAMETRI CON VALORI DI DEFAULT -----
      count = 0
      ' Fields that older layouts may lack get defaults before reading starts.
      m_aggiungi_spese_usura = False
      m_spese_no_ricalcolo = 0
      m_tipo_rimessa_scalare = DEFAULT_RIMESSA_MOVIMENTI
      ' A loaded quarter is never consistent. It must go through CommittDaContoAggiornato before
      ' its computed data are used.
      m_consistente = False

      '----- CARICA IL QUARTO -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      ' In VB, a string compared with = Nothing is also equal when empty, so a blank line counts
      ' as missing here and below.
      If Not l_stringa = Nothing Then
        If Byte.TryParse(l_stringa, m_quarto) Then
          ' The quarter must be 1–4 and the year 1900–2100. GoTo skips the error exit only when
          ' the value passes.
          If m_quarto >= 1 And m_quarto <= 4 Then GoTo anno
        End If
      End If
      If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                   "errore nel caricamento dei dati trimestrali: " & _
                                                                   "valore quarto non valido")
      Return False

anno:

      '----- CARICA L'ANNO -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If Not l_stringa = Nothing Then
        If Integer.TryParse(l_stringa, m_anno) Then
          If m_anno >= 1900 And m_anno <= 2100 Then GoTo tipo_valuta
        End If
      End If
      If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                   "errore nel caricamento dei dati trimestrali: " & _
                                                                   "valore anno non valido")
      Return False

tipo_valuta:
      ' The notice texts need the year and quarter, so they are built only after both are read.
      l_notifica = "errore nel caricamento dei dati trimestrali (anno " & m_anno.ToString & ", quarto " & m_quarto.ToString & "): "
      l_riga_saltata = "saltata riga nel caricamento dei dati trimestrali (anno " & m_anno.ToString & ", quarto " & m_quarto.ToString & ")"

      '----- CARICA IL TIPO DI VALUTA -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Byte.TryParse(l_stringa, m_tipo_valuta) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo valuta non valido")
        Return False
      End If

      '----- CARICA IL TIPO DI INSERIMENTO
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Byte.TryParse(l_stringa, m_tipo_inserimento) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo inserimento non valido")
        Return False
      End If

      '----- CARICA L'ALIQUOTA FISCALE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Double.TryParse(l_stringa, _
                                                        NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                                                        STILE_CULTURA, _
                                                        m_aliquota_fiscale) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore aliquota fiscale non valido")
        Return False
      End If
      ' The rate is read as a percentage from 0 to 100 and stored as a fraction. For example, 12.5
      ' becomes 0.125.
      If m_aliquota_fiscale < 0 Or m_aliquota_fiscale > 100 Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore aliquota fiscale fuori dai limiti consentiti")
        Return False
      End If
      'lo normalizza percentuale sull'unità
      m_aliquota_fiscale = m_aliquota_fiscale / 100

      '----- DETERMINA LE DATE DI INIZIO E FINE DEI MOVIMENTI/SCALARE DA CARICARE -----
      data_inizio = dati_trimestre.data_inizio_solare(m_anno, m_quarto)
      ' Movement, condition and paper dates are checked against the solar quarter, not the
      ' accounting one.
      data_fine = dati_trimestre.data_fine_solare(m_anno, m_quarto)

      '----- CARICA I DATI DEI MOVIMENTI? -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Boolean_TryParse(l_stringa, m_dati_movimenti_valid) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "flag movimenti validi non valida")
        Return False
      End If

      '----- CARICA IL SALDO INIZIALE DEI MOVIMENTI -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore saldo iniziale movimenti non valido")
        Return False
      End If

      If m_tipo_valuta = VALUTA_LIRE Then
        ' Lire are whole numbers with thousands separators, bounded by the fixed limit.
        If Not Long.TryParse(l_stringa, _
                             NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite, _
                             STILE_CULTURA, _
                             m_saldo_iniziale_movimenti) OrElse Math.Abs(m_saldo_iniziale_movimenti) > riga_movimenti.MAX_VALUE_LIRA Then

          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "valore saldo iniziale movimenti non valido")
          Return False
        End If
      Else
        If Not Double.TryParse(l_stringa, _
                               Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                               STILE_CULTURA, _
                               aliquota) OrElse Math.Abs(aliquota) > riga_movimenti.MAX_VALUE_EURO Then

          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "valore saldo iniziale movimenti non valido")
          Return False
        End If
        'per questioni di approssimazione è più semplice trasformare i dati in Long anzichè in Double
        'quindi moltiplica prima per un milione e poi opera l'arrotondamento
        m_saldo_iniziale_movimenti = CLng(1000000.0# * aliquota)
      End If

      If m_dati_movimenti_valid Then

        '----- CARICA IL TAG DI INIZIO MOVIMENTI -----
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_MOVIMENTI", True) <> 0 Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'INIZIO_MOVIMENTI'")
          Return False
        End If

        '----- CARICAMENTO DELLE RIGHE -----
        Do
          l_stringa = fileReader.ReadLine
          row_index += 1
          If l_stringa = Nothing Then
            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "non trovato TAG 'FINE_MOVIMENTI'")
            Return False

            'se trova il tag di fine esce dal ciclo
          ElseIf String.Compare(l_stringa.Trim, "FINE_MOVIMENTI", True) = 0 Then
            Exit Do
          Else
            'carica e verifica la correttezza del singolo movimento
            row_movimento = New riga_movimenti

            ' l_message collects the reasons for a skipped row. The checks below append to it only
            ' while the row is still valid.
            riga_valida = row_movimento.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index)

            'verifica le date di inizio trimestre e fine trimestre
            If riga_valida AndAlso row_movimento.data < data_inizio Then
              l_message = l_message & "data operazione antecedente all'inizio del trimestre"
              riga_valida = False
            End If
            If riga_valida AndAlso row_movimento.data > data_fine Then
              l_message = l_message & "data operazione successiva alla fine del trimestre"
              riga_valida = False
            End If

            If Not riga_valida Then
              If Not IsNothing(logFileWriter) Then
                logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                        l_riga_saltata)
                logFileWriter.WriteLine(vbTab & l_message)
              End If
              row_movimento = Nothing
            Else
              count = count + 1
              ' Positions run from 1 in file order, counting accepted rows only. Save writes the
              ' rows back in this order.
              row_movimento.posizione = count
              m_lista_movimenti.Add(row_movimento)
              row_movimento = Nothing
            End If
          End If
        Loop

      End If

      '----- CARICA I DATI DELLA SCALARE? -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Boolean_TryParse(l_stringa, m_dati_scalare_valid) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "flag validità scalare non corretta")
        Return False
      End If

      '----- CARICA IL SALDO INIZIALE DI SCALARE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore postergati scalare non valido")
        Return False
      End If

      If m_tipo_valuta = VALUTA_LIRE Then
        If Not Long.TryParse(l_stringa, _
                             NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite, _
                             STILE_CULTURA, _
                             m_postergati_scalare) OrElse Math.Abs(m_postergati_scalare) > riga_movimenti.MAX_VALUE_LIRA Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "valore postergati scalare movimenti non valido")
          Return False
        End If
      Else
        If Not Double.TryParse(l_stringa, _
                               Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                               STILE_CULTURA, _
                               aliquota) OrElse Math.Abs(aliquota) > riga_movimenti.MAX_VALUE_EURO Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "valore postergati scalare movimenti non valido")
          Return False
        End If
        'per questioni di approssimazione è più semplice trasformare i dati in Long anzichè in Double
        'quindi moltiplica prima per un milione e poi opera l'arrotondamento
        m_postergati_scalare = CLng(1000000.0# * aliquota)
      End If

      '----- CARICA IL TIPO DI DATA OPERAZIONE SCALARE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not tipo_data_scalare_TryParse(l_stringa, m_tipo_data_operazione_scalare) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo data operazione scalare non valido")
        Return False
      End If

      '----- CARICA LA DATA DELL'OPERAZIONE SCALARE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not DateTime.TryParse(l_stringa, m_data_specifica_operazione_scalare) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore data specifica operazione scalare non valido")
        Return False
      End If
      If m_data_specifica_operazione_scalare < data_inizio Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "data specifica operazione scalare antecedente all'inizio del trimestre")
      End If
      If m_data_specifica_operazione_scalare > data_fine Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "data specifica operazione scalare successiva alla fine del trimestre")
      End If

      '----- CARICA LA DATA DI DISPONIBILITA' SCALARE PER LE COMPETENZE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Byte.TryParse(l_stringa, m_data_disponibilità_scalare) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "valore data disponibilità scalare non valido")
        Return False
      End If

      '----- CARICA IL TIPO DI RETTIFICHE COINCIDENTI -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse Not Byte.TryParse(l_stringa, m_tipo_rettifiche_coincidenti) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo rettifiche coincidenti non valido")
        Return False
      End If

      If m_dati_scalare_valid Then

        '----- CARICA IL TAG DI INIZIO SCALARE -----
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_SCALARE", True) <> 0 Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'INIZIO_SCALARE'")
          Return False
        End If

        '----- CARICAMENTO DELLE RIGHE -----
        Do
          l_stringa = fileReader.ReadLine
          row_index += 1
          If l_stringa = Nothing Then
            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "non trovato TAG 'FINE_SCALARE'")
            Return False

            'se trova il tag di fine esce dal ciclo
          ElseIf String.Compare(l_stringa.Trim, "FINE_SCALARE", True) = 0 Then
            Exit Do
          Else
            'carica e verifica la correttezza del singolo movimento
            row_scalare = New riga_scalare()

            riga_valida = row_scalare.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index)

            'verifica le date di inizio trimestre e fine trimestre
            If riga_valida AndAlso row_scalare.valuta > data_fine Then
              ' Scalare rows may be dated before the quarter start (earlier residui), but not
              ' after its end.
              l_message = l_message & "data valuta successiva alla fine del trimestre"
              riga_valida = False
            End If
            If riga_valida Then
              ' Two scalare rows with the same valuta are not allowed; the later one is skipped.
              For count = 0 To m_lista_scalare.Count - 1
                'ritorna falso se trova lo stesso movimento più di una volta
                If row_scalare.valuta = m_lista_scalare(count).valuta Then
                  l_message = l_message & "data valuta già presente nel conto scalare"
                  riga_valida = False
                  Exit For
                End If
              Next
            End If
            If Not riga_valida Then
              If Not IsNothing(logFileWriter) Then
                logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                        l_riga_saltata)
                logFileWriter.WriteLine(vbTab & l_message)
              End If
              row_scalare = Nothing
            Else
              'aggiunge la riga
              m_lista_scalare.Add(row_scalare)
              row_scalare = Nothing
            End If
          End If
        Loop

      End If


      '----- CARICA IL TAG DI INIZIO TASSI DEBITORI -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_INTERESSI_DEBITORI", True) <> 0 Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "non trovato TAG 'INIZIO_INTERESSI_DEBITORI'")
        Return False
      End If

      '----- CARICAMENTO DELLE RIGHE -----
      Dim row_condizione As riga_condizioni_competenza
      Do
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'FINE_INTERESSI_DEBITORI'")
          Return False

          'se trova il tag di fine esce dal ciclo
        ElseIf String.Compare(l_stringa.Trim, "FINE_INTERESSI_DEBITORI", True) = 0 Then
          Exit Do
        Else
          'carica e verifica la correttezza del singolo movimento
          row_condizione = New riga_condizioni_competenza
          riga_valida = row_condizione.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index, False)

          'verifica le date di inizio trimestre e fine trimestre
          If riga_valida AndAlso row_condizione.decorrenza < data_inizio Then
            l_message = l_message & "data decorrenza antecedente all'inizio del trimestre"
            riga_valida = False
          End If
          If riga_valida AndAlso row_condizione.decorrenza > data_fine Then
            l_message = l_message & "data decorrenza successiva alla fine del trimestre"
            riga_valida = False
          End If
          If riga_valida Then
            ' A condition row is a duplicate when both decorrenza and limite match a row already
            ' loaded.
            For count = 0 To m_lista_tassi_debito.Count - 1
              'ritorna falso se trova lo stesso movimento più di una volta
              If row_condizione.decorrenza = m_lista_tassi_debito(count).decorrenza AndAlso row_condizione.limite = m_lista_tassi_debito(count).limite Then
                l_message = l_message & "decorrenza e limite già presenti nell'elenco"
                riga_valida = False
                Exit For
              End If
            Next
          End If
          If Not riga_valida Then
            If Not IsNothing(logFileWriter) Then
              logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                      l_riga_saltata)
              logFileWriter.WriteLine(vbTab & l_message)
            End If
            row_condizione = Nothing
          Else
            'aggiunge la riga
            m_lista_tassi_debito.Add(row_condizione)
            row_condizione = Nothing
          End If
        End If
      Loop

      '----- CARICA IL TAG DI INIZIO TASSI CREDITORI -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_INTERESSI_CREDITORI", True) <> 0 Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "non trovato TAG 'INIZIO_INTERESSI_CREDITORI'")
        Return False
      End If

      '----- CARICAMENTO DELLE RIGHE -----
      Dim row_condizione2 As riga_condizioni_competenza
      Do
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'FINE_INTERESSI_CREDITORI'")
          Return False

          'se trova il tag di fine esce dal ciclo
        ElseIf String.Compare(l_stringa.Trim, "FINE_INTERESSI_CREDITORI", True) = 0 Then
          Exit Do
        Else
          'carica e verifica la correttezza del singolo movimento
          row_condizione2 = New riga_condizioni_competenza
          riga_valida = row_condizione2.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index, False)

          'verifica le date di inizio trimestre e fine trimestre
          If riga_valida AndAlso row_condizione2.decorrenza < data_inizio Then
            l_message = l_message & "data decorrenza antecedente all'inizio del trimestre"
            riga_valida = False
          End If
          If riga_valida AndAlso row_condizione2.decorrenza > data_fine Then
            l_message = l_message & "data decorrenza successiva alla fine del trimestre"
            riga_valida = False
          End If
          If riga_valida Then
            For count = 0 To m_lista_tassi_credito.Count - 1
              'ritorna falso se trova lo stesso movimento più di una volta
              If row_condizione2.decorrenza = m_lista_tassi_credito(count).decorrenza AndAlso row_condizione2.limite = m_lista_tassi_credito(count).limite Then
                l_message = l_message & "decorrenza e limite già presenti nell'elenco"
                riga_valida = False
                Exit For
              End If
            Next
          End If
          If Not riga_valida Then
            If Not IsNothing(logFileWriter) Then
              logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                      l_riga_saltata)
              logFileWriter.WriteLine(vbTab & l_message)
            End If
            row_condizione2 = Nothing
          Else
            'aggiunge la riga
            m_lista_tassi_credito.Add(row_condizione2)
            row_condizione2 = Nothing
          End If
        End If
      Loop

      '----- CARICA IL TAG DI INIZIO CMS -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_CMS", True) <> 0 Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "non trovato TAG 'INIZIO_CMS'")
        Return False
      End If

      '----- CARICAMENTO DELLE RIGHE -----
      Dim row_condizione3 As riga_condizioni_competenza
      Do
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'FINE_CMS'")
          Return False

          'se trova il tag di fine esce dal ciclo
        ElseIf String.Compare(l_stringa.Trim, "FINE_CMS", True) = 0 Then
          Exit Do
        Else
          'carica e verifica la correttezza del singolo movimento
          row_condizione3 = New riga_condizioni_competenza
          riga_valida = row_condizione3.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index, False)

          'verifica le date di inizio trimestre e fine trimestre
          If riga_valida AndAlso row_condizione3.decorrenza < data_inizio Then
            l_message = l_message & "data decorrenza antecedente all'inizio del trimestre"
            riga_valida = False
          End If
          If riga_valida AndAlso row_condizione3.decorrenza > data_fine Then
            l_message = l_message & "data decorrenza successiva alla fine del trimestre"
            riga_valida = False
          End If
          If riga_valida Then
            For count = 0 To m_lista_CMS.Count - 1
              'ritorna falso se trova lo stesso movimento più di una volta
              If row_condizione3.decorrenza = m_lista_CMS(count).decorrenza AndAlso row_condizione3.limite = m_lista_CMS(count).limite Then
                l_message = l_message & "decorrenza e limite già presenti nell'elenco"
                riga_valida = False
                Exit For
              End If
            Next
          End If
          If Not riga_valida Then
            If Not IsNothing(logFileWriter) Then
              logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                      l_riga_saltata)
              logFileWriter.WriteLine(vbTab & l_message)
            End If
            row_condizione3 = Nothing
          Else
            'aggiunge la riga
            m_lista_CMS.Add(row_condizione3)
            row_condizione3 = Nothing
          End If
        End If
      Loop

      '----- CARICA IL TAG DI INIZIO COMPETENZE CARTACEE -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "INIZIO_COMPETENZE_CARTACEE", True) <> 0 Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "non trovato TAG 'INIZIO_COMPETENZE_CARTACEE'")
        Return False
      End If

      '----- CARICAMENTO DELLE RIGHE -----
      Dim l_i_tipo_competenza As Integer
      Dim l_array_competenze As Array
      ' Paper rows are positional: the Nth row of the block belongs to the Nth value of
      ' tipo_competenza. Rows after those are quarter expenses. The counter starts at -1 so that
      ' the first line read gets position 0.
      l_i_tipo_competenza = -1
      l_array_competenze = [Enum].GetValues(GetType(tipo_competenza))
      Do
        l_stringa = fileReader.ReadLine
        row_index += 1
        ' The counter advances on every line read, including the end tag. At the tag it equals the
        ' number of data lines read.
        l_i_tipo_competenza += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "non trovato TAG 'FINE_COMPETENZE_CARTACEE'")
          Return False

          'se trova il tag di fine esce dal ciclo
        ElseIf String.Compare(l_stringa.Trim, "FINE_COMPETENZE_CARTACEE", True) = 0 Then

          'verifica che siano state lette tutte le righe
          If l_i_tipo_competenza - 1 < l_array_competenze.GetUpperBound(0) Then
            ' Fewer lines than competence types were read. Each position that is missing, or whose
            ' description does not match its type (a storno of matching sign is accepted), gets an
            ' empty row inserted at that position, so the positions stay aligned.
            For l_i_tipo_competenza = l_array_competenze.GetLowerBound(0) To l_array_competenze.GetUpperBound(0)
              'controlla se ci sono righe precedenti non lette o omesse nel file di input,
              'in tal caso le recupera
              If l_i_tipo_competenza > m_lista_competenze_cartacee.Count - 1 OrElse _
                 Not (m_lista_competenze_cartacee(l_i_tipo_competenza).descrizione = riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)) Or _
                 (riga_movimenti.Is_storno_avere(m_lista_competenze_cartacee(l_i_tipo_competenza).descrizione) And m_lista_competenze_cartacee(l_i_tipo_competenza).avere >= m_lista_competenze_cartacee(l_i_tipo_competenza).dare) Or _
                 (riga_movimenti.Is_storno_dare(m_lista_competenze_cartacee(l_i_tipo_competenza).descrizione) And m_lista_competenze_cartacee(l_i_tipo_competenza).avere <= m_lista_competenze_cartacee(l_i_tipo_competenza).dare)) Then

                'determina il tipo di rimessa della riga
                If riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)) = tipo_operazione.generica_data_valuta Then
                  ' A row whose operation is generica_data_valuta is put back in deposit only for
                  ' a negative balance; every other placeholder is never put back.
                  l_tipo_rimessa = tipo_rimessa.saldo_neg_extra
                Else
                  l_tipo_rimessa = tipo_rimessa.mai
                End If

                'crea la riga vuota
                row_movimento = New riga_movimenti

                'regola i dati della riga
                row_movimento.SetAllData(data_fine_solare(m_anno, m_quarto), _
                                         data_fine_solare(m_anno, m_quarto), _
                                         0, _
                                         0, _
                                         riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)), _
                                         l_tipo_rimessa, _
                                         0, _
                                         0, _
                                         New Date(0L), _
                                         "", _
                                         "Riga mancante nel caricamento dei dati")

                'inserisci la nuova riga
                m_lista_competenze_cartacee.Insert(l_i_tipo_competenza, row_movimento)
                ' Insert, not Add: the placeholder must take the type's position and push any
                ' later rows down.
                row_movimento = Nothing

                'segnala l'omissione
                l_message = "Riga mancante nel caricamento dei dati delle competenze cartacee"
                If Not IsNothing(logFileWriter) Then
                  logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                          l_riga_saltata)
                  logFileWriter.WriteLine(vbTab & l_message)
                End If
              End If

              'imposta la nota in ogni caso, in modo da rettificarla in caso di bug nella rettifica
              m_lista_competenze_cartacee(l_i_tipo_competenza).nota = riga_condizioni_competenza.competenza2stringa(CType(l_i_tipo_competenza, tipo_competenza))

            Next
          End If

          'esce dal ciclo
          Exit Do
        Else
          'carica e verifica la correttezza della singola riga cartacea
          row_movimento = New riga_movimenti
          riga_valida = row_movimento.load(l_stringa, numeric, versione, m_tipo_valuta, l_message, row_index)

          'verifica le date di inizio trimestre e fine trimestre
          If riga_valida AndAlso row_movimento.data < data_inizio Then
            l_message = l_message & "data operazione antecedente all'inizio del trimestre"
            riga_valida = False
          End If
          If riga_valida AndAlso row_movimento.data > data_fine Then
            l_message = l_message & "data operazione successiva alla fine del trimestre"
            riga_valida = False
          End If

          If Not riga_valida Then
            'segnala l'errore e poi:
            'se è stato totalmente caricato crea una nuova riga
            'se l'indice supera il range da errore
            If Not IsNothing(logFileWriter) Then
              logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                      l_riga_saltata)
              logFileWriter.WriteLine(vbTab & l_message)
            End If
            row_movimento = Nothing
            ' A malformed row in a typed position is replaced with a zeroed row of that type,
            ' dated at the quarter end, so the positional layout survives. A malformed row past
            ' the typed positions is dropped.
            If l_i_tipo_competenza >= l_array_competenze.GetLowerBound(0) And l_i_tipo_competenza <= l_array_competenze.GetUpperBound(0) Then
              'determina il tipo di rimessa della riga
              If riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)) = tipo_operazione.generica_data_valuta Then
                l_tipo_rimessa = tipo_rimessa.saldo_neg_extra
              Else
                l_tipo_rimessa = tipo_rimessa.mai
              End If

              row_movimento = New riga_movimenti
              'crea la riga corretta e la salva in entrambi i casi (anchè se ci sono stati errori)
              row_movimento.SetAllData(data_fine_solare(m_anno, m_quarto), _
                                       data_fine_solare(m_anno, m_quarto), _
                                       0, _
                                       0, _
                                       riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)), _
                                       l_tipo_rimessa, _
                                       0, _
                                       0, _
                                       Riga_movimenti.CalcolaDataDisponibilità(data_fine_solare(m_anno, m_quarto), data_fine_solare(m_anno, m_quarto), _
                                                                               riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza))), _
                                       riga_condizioni_competenza.competenza2stringa(CType(l_i_tipo_competenza, tipo_competenza)), _
                                       "Errori nel caricamento dei dati")
            Else
              row_movimento = Nothing
              ' Dropping an extra row skips the Add below. The counter has still advanced, so the
              ' following rows keep their positions.
              Continue Do
            End If
          End If

          'inserisci la riga
          m_lista_competenze_cartacee.Add(row_movimento)
          row_movimento = Nothing
        End If
      Loop

      '----- CARICA I DATI DI COMODO TEMPORANEI -----
      'entra solo se se è in versione DEVELOPMENT

      If versione = TIPO_VERSIONE_FILE.DEVELOPMENT Then
        'cerca il nuovo tag
        'se trova una stringa non vuota e non tag esce 
        l_stringa = fileReader.ReadLine
        ' Development files wrap each optional block in tags. The line read here is a look-ahead:
        ' it is either the REV_B tag or already the next field.
        row_index += 1
      End If

      ' User files have no tags, so the deposit type is read straight away.
      If versione <> TIPO_VERSIONE_FILE.DEVELOPMENT OrElse _
         (Not l_stringa = Nothing AndAlso String.Compare(l_stringa.Trim, "INIZIO_DATI_TRIMESTRE_REV_B", True) = 0) Then

        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "tipo rimessa scalare non valido")
          Return False
        End If

        '----- CARICA IL TIPO DI RIMESSA -----
        If Not riga_movimenti.tipo_rimessa_TryParse(l_stringa, m_tipo_rimessa_scalare) Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "tipo rimessa scalare non valido")
          Return False
        End If

        '----- CARICA IL TAG DI FINE REV_B -----
        If versione = TIPO_VERSIONE_FILE.DEVELOPMENT Then
          l_stringa = fileReader.ReadLine
          row_index += 1
          If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "FINE_DATI_TRIMESTRE_REV_B", True) <> 0 Then
            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "non trovato TAG 'FINE_DATI_TRIMESTRE_REV_B'")
            Return False
          End If
          ' After the REV_B end tag, the next line becomes the look-ahead tested for the REV_A
          ' tag.
          l_stringa = fileReader.ReadLine
          row_index += 1
        End If
      End If

      'cerca il nuovo tag
      'se trova il tag esce 
      'se trova una stringa vuota o non tag esce saltando le righe che seguono
      If versione <> TIPO_VERSIONE_FILE.DEVELOPMENT OrElse _
         (Not l_stringa = Nothing AndAlso String.Compare(l_stringa.Trim, "INIZIO_DATI_TRIMESTRE_REV_A", True) = 0) Then

        '----- CARICA FLAG AGGIUNTA SPESE USURA NEL TRIMESTRE -----
        l_stringa = fileReader.ReadLine
        ' The REV_A block holds the usury expense flag and the non-recalculable expenses.
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "flag aggiunta spese usura non valido")
          Return False
        End If
        If Not Boolean_TryParse(l_stringa, m_aggiungi_spese_usura) Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "flag aggiunta spese usura non valido")
          Return False
        End If

        '----- CARICA VALORE DI SPESE NON RICALCOLABILI DEL TRIMESTRE -----
        l_stringa = fileReader.ReadLine
        row_index += 1
        If l_stringa = Nothing Then
          If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                       l_notifica & _
                                                                       "valore spese non ricalcolabili a usura non valido")
          Return False
        End If

        If m_tipo_valuta = VALUTA_LIRE Then
          If Not Long.TryParse(l_stringa, _
                               NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite, _
                               STILE_CULTURA, _
                               m_spese_no_ricalcolo) OrElse Math.Abs(m_spese_no_ricalcolo) > riga_movimenti.MAX_VALUE_LIRA Then

            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "valore spese non ricalcolabili non valido")
            Return False
          End If
        Else
          If Not Double.TryParse(l_stringa, _
                                 Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                                 STILE_CULTURA, _
                                 aliquota _
                                ) OrElse Math.Abs(aliquota) > riga_movimenti.MAX_VALUE_EURO Then

            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "valore spese non ricalcolabili non valido")
            Return False
          End If
          'per questioni di approssimazione è più semplice trasformare i dati in Long anzichè in Double
          'quindi moltiplica prima per un milione
          m_spese_no_ricalcolo = CLng(1000000.0# * aliquota)
        End If

        ' From REV_A on, the usury expenses follow, plus five reserved lines that are read and
        ' ignored. Earlier files leave the usury expenses at 0.
        If versione >= TIPO_VERSIONE_FILE.VERSIONE_1 Then
          '----- CARICA VALORE DI SPESE TRIMESTRALI PER VERIFICA USURA -----
          l_stringa = fileReader.ReadLine
          row_index += 1
          If l_stringa = Nothing Then
            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "valore spese per verifica usura non valido")
            Return False
          End If

          If m_tipo_valuta = VALUTA_LIRE Then
            If Not Long.TryParse(l_stringa, _
                                 NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite, _
                                 STILE_CULTURA, _
                                 m_spese_usura) OrElse Math.Abs(m_spese_usura) > riga_movimenti.MAX_VALUE_LIRA Then

              If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                           l_notifica & _
                                                                           "valore spese per verifica usura non valido")
              Return False
            End If
          Else
            If Not Double.TryParse(l_stringa, _
                                   Globalization.NumberStyles.AllowThousands Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, _
                                   STILE_CULTURA, _
                                   aliquota _
                                  ) OrElse Math.Abs(aliquota) > riga_movimenti.MAX_VALUE_EURO Then

              If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                           l_notifica & _
                                                                           "valore spese per verifica usura non valido")
              Return False
            End If
            'per questioni di approssimazione è più semplice trasformare i dati in Long anzichè in Double
            'quindi moltiplica prima per un milione
            m_spese_usura = CLng(1000000.0# * aliquota)
          End If

          '----- CARICA 5 RIGHE RISERVATE -----
          For count = 1 To 5
            l_stringa = fileReader.ReadLine
            row_index += 1
          Next count
        Else
          m_spese_usura = 0
        End If
        '----- CARICA IL TAG DI FINE REV_A -----
        If versione = TIPO_VERSIONE_FILE.DEVELOPMENT Then
          l_stringa = fileReader.ReadLine
          row_index += 1
          If l_stringa = Nothing OrElse String.Compare(l_stringa.Trim, "FINE_DATI_TRIMESTRE_REV_A", True) <> 0 Then
            If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                         l_notifica & _
                                                                         "non trovato TAG 'FINE_DATI_TRIMESTRE_REV_A'")
            Return False
          End If
          ' In development files the line after the REV_A block is already the debit settlement
          ' field.
          l_stringa = fileReader.ReadLine
          row_index += 1
        End If
      End If

      'ricerca del tag che denota liquidazione_debitori se in versione DEVELOPMENT (condizionatamente dalla precedente lettura di una stringa vuota)
      'oppure normale lettura in versione USER
      If versione <> TIPO_VERSIONE_FILE.DEVELOPMENT Then
        ' User files read the settlement field fresh, since no look-ahead line is pending.
        l_stringa = fileReader.ReadLine
        row_index += 1
      End If

      '----- CARICA IL TIPO DI LIQUIDAZIONE ANTERGATA DEL TRIMESTRE -----
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione debitori non trovato")
        Return False
      End If
      If Not tipo_liquidazione_antergata_TryParse(l_stringa, m_liquidazione_debitori) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione debitori non valido")
        Return False
      End If

      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione creditori non trovato")
        Return False
      End If
      If Not tipo_liquidazione_antergata_TryParse(l_stringa, m_liquidazione_creditori) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione creditori non valido")
        Return False
      End If

      '----- CARICA IL TIPO DI LIQUIDAZIONE ANTERGATA DEL CMS -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione CMS non trovato")
        Return False
      End If
      If Not tipo_liquidazione_antergata_TryParse(l_stringa, m_liquidazione_CMS) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo liquidazione CMS non valido")
        Return False
      End If

      '----- CARICA LE IMPOSTAZIONI PER IL CALCOLO CMS -----
      l_stringa = fileReader.ReadLine
      row_index += 1
      If l_stringa = Nothing Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo saldi CMS non trovato")
        Return False
      End If
      If Not tipo_saldi_CMS_TryParse(l_stringa, m_saldi_CMS) Then
        If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ", " & _
                                                                     l_notifica & _
                                                                     "tipo saldi CMS non valido")
        Return False
      End If

    Catch e As Exception
      ' Any runtime error ends the load with False. Lists may be partly filled, and the quarter
      ' stays inconsistent.
      If Not IsNothing(logFileWriter) Then logFileWriter.WriteLine("Riga " & row_index.ToString & ": errore di runtime nel caricamento dei dati trimestrali")
      Return False
    End Try

    'ok
    Return True
  End Function
  ''' <summary>
  ''' Writes the quarter in the order Load reads it. No REV tags are written, so the output follows
  ''' the layout Load reads when versione is not DEVELOPMENT and is at least REV_A.
  ''' </summary>
  Public Function Save(ByVal fileWriter As StreamWriter, _
                       ByVal numeric As Boolean) As Boolean

    Dim ltempint As Integer
    Dim row_movimento As riga_movimenti
    Dim count As Integer
    Dim row_scalare As riga_scalare
    Dim row_tasso_debito As riga_condizioni_competenza
    Dim row_tasso_credito As riga_condizioni_competenza
    Dim row_CMS As riga_condizioni_competenza
    Dim row_movimento_cartaceo As riga_movimenti

    Try

      '----- SALVA IL QUARTO E L'ANNO E LA VALUTA -----
      FileWriter.WriteLine(m_quarto.ToString)
      FileWriter.WriteLine(m_anno.ToString)
      ' Next come the input type and the fiscal rate. The rate is written as a percentage with
      ' three decimals. For example, 0.125 is written as 12.500.
      FileWriter.WriteLine(m_tipo_valuta.ToString)

      '----- SALVA IL TIPO DI INSERIMENTO E L'ALIQUOTA FISCALE -----
      FileWriter.WriteLine(m_tipo_inserimento.ToString)
      'salva i valori percentuali prima della normalizzazione
      FileWriter.WriteLine(FormatNumber(m_aliquota_fiscale * 100, 3, TriState.True, TriState.False, TriState.True))

      '----- SCRIVE SE IL TRIMESTRE È CONSISTENTE -----
      If numeric Then
        ' With numeric set, flags are written as 1 or 0; otherwise as True or False.
        ' Boolean_TryParse in Load reads them back.
        If m_dati_movimenti_valid Then
          FileWriter.WriteLine("1")
        Else
          FileWriter.WriteLine("0")
        End If
      Else
        FileWriter.WriteLine(m_dati_movimenti_valid.ToString)
      End If

      'scrive il saldo iniziale valido
      If m_tipo_valuta = VALUTA_LIRE Then
        FileWriter.WriteLine(FormatNumber(m_saldo_iniziale_movimenti, 0, TriState.True, TriState.False, TriState.True))
      Else
        ' Euro amounts pass through scala_arrotonda_euro and are written with two decimals; lire
        ' are written as whole numbers.
        FileWriter.WriteLine(FormatNumber(scala_arrotonda_euro(m_saldo_iniziale_movimenti), 2, TriState.True, TriState.False, TriState.True))
      End If

      ' Movements are written in position order, then sorted back by date and valuta, so the
      ' in-memory order is unchanged after saving.
      If m_dati_movimenti_valid Then

        'ordina l'array per data di inserimento
        m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByPosizione)

        '----- INIZIO SCRITTURA DEL BLOCCO DI MOVIMENTI ORDINATO PER POSIZIONE -----
        FileWriter.WriteLine("INIZIO_MOVIMENTI")

        'inserisce una riga di testo per ogni riga contenuta
        For Each row_movimento In m_lista_movimenti
          If Not row_movimento.Save(FileWriter, numeric, m_tipo_valuta) Then Return False
        Next

        '----- FINE SCRITTURA DEL BLOCCO DI MOVIMENTI -----
        FileWriter.WriteLine("FINE_MOVIMENTI")

        'ripristina l'array ordinandolo per data operazione e valuta
        m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

      End If

      '----- SCRIVE SE IL TRIMESTRE È CONSISTENTE -----
      If numeric Then
        If m_dati_scalare_valid Then
          FileWriter.WriteLine("1")
        Else
          FileWriter.WriteLine("0")
        End If
      Else
        FileWriter.WriteLine(m_dati_scalare_valid.ToString)
      End If

      'scrive il saldo iniziale valido
      If m_tipo_valuta = VALUTA_LIRE Then
        FileWriter.WriteLine(FormatNumber(m_postergati_scalare, 0, TriState.True, TriState.False, TriState.True))
      Else
        FileWriter.WriteLine(FormatNumber(scala_arrotonda_euro(m_postergati_scalare), 2, TriState.True, TriState.False, TriState.True))
      End If

      'salva il tipo di data scalare
      If numeric Then
        ltempint = m_tipo_data_operazione_scalare
        FileWriter.WriteLine(ltempint.ToString)
      Else
        FileWriter.WriteLine(m_tipo_data_operazione_scalare.ToString)
      End If

      'salva la data dell'operazione scalare
      FileWriter.WriteLine(m_data_specifica_operazione_scalare.ToString(DTFI.ShortDatePattern))

      '----- SALVA LA DATA DI DISPONIBILITA' SCALARE PER LE COMPETENZE -----
      FileWriter.WriteLine(m_data_disponibilità_scalare.ToString)

      '----- SALVA IL TIPO DI RETTIFICHE COINCIDENTI -----
      FileWriter.WriteLine(m_tipo_rettifiche_coincidenti.ToString)


      If m_dati_scalare_valid Then

        '----- INIZIO SCRITTURA DEL BLOCCO DI SCALARE -----
        FileWriter.WriteLine("INIZIO_SCALARE")

        'inserisce una riga di testo per ogni riga contenuta
        For Each row_scalare In m_lista_scalare
          ' A row that fails to save stops the save with False; the lines already written stay in
          ' the file.
          If Not row_scalare.Save(FileWriter, m_tipo_valuta) Then Return False
        Next

        '----- FINE SCRITTURA DEL BLOCCO DI SCALARE -----
        FileWriter.WriteLine("FINE_SCALARE")

      End If

      '----- INIZIO SCRITTURA DEL BLOCCO DI TASSI DEBITORI -----
      FileWriter.WriteLine("INIZIO_INTERESSI_DEBITORI")

      For Each row_tasso_debito In m_lista_tassi_debito
        If Not row_tasso_debito.Save(FileWriter, numeric, m_tipo_valuta, False) Then Return False
      Next row_tasso_debito

      '----- FINE SCRITTURA DEL BLOCCO DI TASSI DEBITORI -----
      FileWriter.WriteLine("FINE_INTERESSI_DEBITORI")

      '----- INIZIO SCRITTURA DEL BLOCCO DI TASSI CREDITORI -----
      FileWriter.WriteLine("INIZIO_INTERESSI_CREDITORI")

      For Each row_tasso_credito In m_lista_tassi_credito
        If Not row_tasso_credito.Save(FileWriter, numeric, m_tipo_valuta, False) Then Return False
      Next row_tasso_credito

      '----- FINE SCRITTURA DEL BLOCCO DI TASSI CREDITORI -----
      FileWriter.WriteLine("FINE_INTERESSI_CREDITORI")

      '----- INIZIO SCRITTURA DEL BLOCCO DI COMMISSIONI DI MASSIMO SCOPERTO -----
      FileWriter.WriteLine("INIZIO_CMS")

      For Each row_CMS In m_lista_CMS
        If Not row_CMS.Save(FileWriter, numeric, m_tipo_valuta, False) Then Return False
      Next row_CMS

      '----- FINE SCRITTURA DEL BLOCCO DI COMMISSIONI DI MASSIMO SCOPERTO -----
      FileWriter.WriteLine("FINE_CMS")

      '----- INIZIO SCRITTURA DEL BLOCCO DELLE COMPETENZE CARTACEE -----
      FileWriter.WriteLine("INIZIO_COMPETENZE_CARTACEE")

      For Each row_movimento_cartaceo In m_lista_competenze_cartacee
        If Not row_movimento_cartaceo.Save(FileWriter, numeric, m_tipo_valuta) Then Return False
      Next row_movimento_cartaceo

      '----- FINE SCRITTURA DEL BLOCCO DELLE COMPETENZE CARTACEE -----
      FileWriter.WriteLine("FINE_COMPETENZE_CARTACEE")

      '----- SCRIVE IL TIPO DI RIMESSA -----
      If numeric Then
        ' Enums are written as numbers or names depending on numeric. The TryParse functions
        ' accept both forms.
        ltempint = m_tipo_rimessa_scalare
        FileWriter.WriteLine(ltempint.ToString)
      Else
        FileWriter.WriteLine(m_tipo_rimessa_scalare.ToString)
      End If

      '----- SCRIVE IL FLAG DI AGGIUNTA DELLE SPESE IN USURA -----
      If numeric Then
        If m_aggiungi_spese_usura Then
          FileWriter.WriteLine("1")
        Else
          FileWriter.WriteLine("0")
        End If
      Else
        FileWriter.WriteLine(m_aggiungi_spese_usura.ToString)
      End If

      '----- SCRIVE IL SALDO DELLE SPESE NON RICALCOLABILI -----
      If m_tipo_valuta = VALUTA_LIRE Then
        FileWriter.WriteLine(FormatNumber(m_spese_no_ricalcolo, 0, TriState.True, TriState.False, TriState.True))
      Else
        FileWriter.WriteLine(FormatNumber(scala_arrotonda_euro(m_spese_no_ricalcolo), 2, TriState.True, TriState.False, TriState.True))
      End If

      '----- SCRIVE IL SALDO DELLE SPESE SOGGETTE A VERIFICA USURA -----
      If m_tipo_valuta = VALUTA_LIRE Then
        FileWriter.WriteLine(FormatNumber(m_spese_usura, 0, TriState.True, TriState.False, TriState.True))
      Else
        FileWriter.WriteLine(FormatNumber(scala_arrotonda_euro(m_spese_usura), 2, TriState.True, TriState.False, TriState.True))
      End If

      '----- SCRIVE 5 DATI RISERVATI -----
      For count = 1 To 5
        ' Five placeholder lines keep the layout that Load skips after the usury expenses.
        FileWriter.WriteLine("riservato")
      Next count

      '----- SALVA IL TIPO DI LIQUIDAZIONE ANTERGATA DEI DEBITORI E DEI CREDITORI -----
      If numeric Then
        ' The four settlement and CMS settings close the block, in the order Load reads them.
        ltempint = m_liquidazione_debitori
        FileWriter.WriteLine(ltempint.ToString)
        ltempint = m_liquidazione_creditori
        FileWriter.WriteLine(ltempint.ToString)
        ltempint = m_liquidazione_CMS
        FileWriter.WriteLine(ltempint.ToString)
        ltempint = m_saldi_CMS
        FileWriter.WriteLine(ltempint.ToString)
      Else
        FileWriter.WriteLine(m_liquidazione_debitori.ToString)
        FileWriter.WriteLine(m_liquidazione_creditori.ToString)
        FileWriter.WriteLine(m_liquidazione_CMS.ToString)
        FileWriter.WriteLine(m_saldi_CMS.ToString)
      End If

    Catch e As Exception
      ' Any write error returns False, leaving a partial quarter in the file.
      Return False
    End Try

    Return True
  End Function
#End Region


  'costruttore con trimestre di riferimento (ne copia le impostazioni, mai le liste)
  Public Sub New(ByVal lanno As Integer, ByVal lquarto As Byte, ByVal default_trimestre As dati_trimestre)
    Dim l_i_tipo_competenza As Integer
    Dim row_movimento As riga_movimenti
    Dim l_tipo_rimessa As tipo_rimessa

    '----- CHIAVE PRIMARIA E VALUTA -----
    m_anno = lanno
    m_quarto = lquarto
    If lanno < DEFAULT_PRIMO_ANNO_EURO Then
      m_tipo_valuta = VALUTA_LIRE
    Else
      m_tipo_valuta = VALUTA_EURO
    End If

    '----- LISTE DATI (le binding lists restano Nothing) -----
    m_lista_scalare = New List(Of riga_scalare)(DEFAULT_LUNGHEZZA_SCALARE)
    m_residui_scalare = New List(Of riga_scalare)(DEFAULT_LUNGHEZZA_SCALARE)
    m_lista_movimenti = New List(Of riga_movimenti)(DEFAULT_LUNGHEZZA_MOVIMENTI)
    m_lista_tassi_debito = New List(Of riga_condizioni_competenza)(DEFAULT_LUNGHEZZA_COSTI)
    m_lista_tassi_credito = New List(Of riga_condizioni_competenza)(DEFAULT_LUNGHEZZA_COSTI)
    m_lista_CMS = New List(Of riga_condizioni_competenza)(DEFAULT_LUNGHEZZA_COSTI)
    m_lista_competenze_cartacee = New List(Of riga_movimenti)(DEFAULT_LUNGHEZZA_COSTI)
    m_lista_competenze_calcolo_banca = New List(Of dati_competenze)
    m_lista_competenze_ricalcolo = New List(Of dati_competenze)

    '----- VALORI DI DEFAULT -----
    m_dati_scalare_valid = False
    m_dati_movimenti_valid = False
    m_consistente = False
    m_tipo_inserimento = INS_MOVIMENTI
    'aliquota fiscale del periodo: 30% fino a giugno 1996, 27% fino al 2011, 20% fino a giugno 2014, poi 26%
    If lanno < 1996 OrElse (lanno = 1996 And lquarto <= 2) Then
      m_aliquota_fiscale = DEFAULT_ALIQUOTA_FISCALE_ANTE_GIUGNO_1996
    ElseIf lanno < 2012 Then
      m_aliquota_fiscale = DEFAULT_ALIQUOTA_FISCALE_ANTE_2012
    ElseIf lanno < 2014 OrElse (lanno = 2014 And lquarto <= 2) Then
      m_aliquota_fiscale = DEFAULT_ALIQUOTA_FISCALE_DAL_2012
    Else
      m_aliquota_fiscale = DEFAULT_ALIQUOTA_FISCALE_DAL_2014
    End If
    m_spese_no_ricalcolo = 0
    m_spese_usura = 0
    m_aggiungi_spese_usura = False
    m_saldo_iniziale_movimenti = 0
    m_postergati_scalare = 0
    m_saldo_finale_movimenti = 0
    m_tipo_data_operazione_scalare = tipo_data_scalare.data_valuta
    m_data_specifica_operazione_scalare = data_fine_solare(lanno, lquarto)
    m_data_disponibilità_scalare = 0
    m_tipo_rimessa_scalare = DEFAULT_RIMESSA_MOVIMENTI
    m_tipo_rettifiche_coincidenti = AGGIUNTA_RETTIFICHE_SOSTITUTIVE
    m_liquidazione_debitori = tipo_liquidazione_antergata.saldo_precedenti
    m_liquidazione_creditori = tipo_liquidazione_antergata.saldo_precedenti
    m_liquidazione_CMS = tipo_liquidazione_antergata.saldo_precedenti
    m_saldi_CMS = tipo_saldi_CMS.valuta_scalare

    '----- IMPOSTAZIONI DAL TRIMESTRE DI RIFERIMENTO -----
    'lette dalle proprietà, senza controllo di dispose: il riferimento può essere già distrutto
    If Not IsNothing(default_trimestre) Then
      m_tipo_inserimento = default_trimestre.tipo_inserimento
      m_liquidazione_debitori = default_trimestre.liquidazione_debitori
      m_liquidazione_creditori = default_trimestre.liquidazione_creditori
      m_liquidazione_CMS = default_trimestre.liquidazione_CMS
      m_saldi_CMS = default_trimestre.saldi_CMS
      m_tipo_data_operazione_scalare = default_trimestre.tipo_data_operazione_scalare
      m_data_disponibilità_scalare = default_trimestre.data_disponibilità_scalare
      m_tipo_rettifiche_coincidenti = default_trimestre.tipo_rettifiche_coincidenti
      m_tipo_rimessa_scalare = default_trimestre.tipo_rimessa_scalare
      m_aggiungi_spese_usura = default_trimestre.aggiungi_spese_usura
    End If

    '----- RIGHE FISSE DELLE COMPETENZE CARTACEE (una per tipo di competenza, come in Load) -----
    For l_i_tipo_competenza = 0 To [Enum].GetValues(GetType(tipo_competenza)).GetUpperBound(0)
      If CType(l_i_tipo_competenza, tipo_competenza) = tipo_competenza.tasso_credito Then
        l_tipo_rimessa = tipo_rimessa.saldo_neg_extra
      Else
        l_tipo_rimessa = tipo_rimessa.mai
      End If
      row_movimento = New riga_movimenti
      row_movimento.SetAllData(data_fine_solare(m_anno, m_quarto), data_fine_solare(m_anno, m_quarto), 0, 0, _
                               riga_condizioni_competenza.competenza2tipo_operazione(CType(l_i_tipo_competenza, tipo_competenza)), _
                               l_tipo_rimessa, 0, 0, New Date(0L), _
                               riga_condizioni_competenza.competenza2stringa(CType(l_i_tipo_competenza, tipo_competenza)), "")
      m_lista_competenze_cartacee.Add(row_movimento)
      row_movimento = Nothing
    Next

    '----- COMPETENZE CALCOLATE (dopo la valuta: i dati usura la prendono) -----
    Reset_competenze_calcolo_banca()
    Reset_competenze_ricalcolo()
  End Sub
End Class
