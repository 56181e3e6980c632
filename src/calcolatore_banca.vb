Partial Public Class calcolatore_banca
  Implements IDisposable

  'standard dispose pattern
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    ' Releases the lists and drops the references only when called from Dispose(); the disposed
    ' flag turns every later call into a no-op.
    If Not (Me.disposed) Then
      If (disposing) Then
        'Qui lasciamo il codice che libera le risorse eventualmente gestite da noi,
        'ad esempio gestori di file o connessioni a DBMS
        If Not IsNothing(m_lista_periodi_DebCMSSpese) Then
          If (m_lista_periodi_DebCMSSpese.Count > 0) Then
            m_lista_periodi_DebCMSSpese.Clear()
          End If
          m_lista_periodi_DebCMSSpese = Nothing
        End If


        If Not IsNothing(m_lista_periodi_Creditori) Then
          If (m_lista_periodi_Creditori.Count > 0) Then
            m_lista_periodi_Creditori.Clear()
          End If
          m_lista_periodi_Creditori = Nothing
        End If


        If Not IsNothing(m_scalare_complessivo) Then
          If (m_scalare_complessivo.Count > 0) Then
            m_scalare_complessivo.Clear()
          End If
          m_scalare_complessivo = Nothing
        End If

        If Not IsNothing(m_movimenti_complessivi) Then
          If (m_movimenti_complessivi.Count > 0) Then
            m_movimenti_complessivi.Clear()
          End If
          m_movimenti_complessivi = Nothing
        End If

        ' The bounds 0 to 200 and 0 to 3 match the declared upper bounds of m_scalare_trimestre:
        ' one cell per year from 1900 to 2100 and per quarter.
        For i As Integer = 0 To 200
          For j As Integer = 0 To 3
            If Not IsNothing(m_scalare_trimestre(i, j)) Then
              If (m_scalare_trimestre(i, j).Count > 0) Then
                m_scalare_trimestre(i, j).Clear()
              End If
              m_scalare_trimestre(i, j) = Nothing
            End If
          Next
        Next

        ' m_parametri is created in the constructor and owned by this object. There is no null
        ' check because a second Dispose never reaches this line: disposed is already True.
        m_parametri.Dispose()
        m_parametri = Nothing
        m_conto = Nothing

        If Not IsNothing(m_master_tassi_debito) Then
          If (m_master_tassi_debito.Count > 0) Then
            m_master_tassi_debito.Clear()
          End If
          m_master_tassi_debito = Nothing
        End If
        If Not IsNothing(m_master_tassi_credito) Then
          If (m_master_tassi_credito.Count > 0) Then
            m_master_tassi_credito.Clear()
          End If
          m_master_tassi_credito = Nothing
        End If
        If Not IsNothing(m_master_CMS) Then
          If (m_master_CMS.Count > 0) Then
            m_master_CMS.Clear()
          End If
          m_master_CMS = Nothing
        End If

      End If

    End If
    ' Set whether or not disposing is True.
    disposed = True
  End Sub

  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put clean-up code in Dispose(disposing As Boolean) above.
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  Protected disposed As Boolean = False


#Region "Costruttore della classe"
  ''' <summary>
  ''' Requires a non-Nothing dati_conto. All computed flags start False, and the result lists
  ''' start as Nothing until a calculation fills them.
  ''' </summary>
  Public Sub New(ByVal l_conto As dati_conto)
    If IsNothing(l_conto) Then
      ' Rejects a missing account up front, since every calculation reads m_conto.
      Throw New System.MissingMemberException("calcolatore_banca.New(): object dati_conto cannot be Nothing.")
    End If
    m_conto = l_conto
    ' Each instance creates its own parameter object and disposes it in Dispose.
    m_parametri = New dati_calcolo_banca()
    m_lista_periodi_DebCMSSpese = Nothing
    m_lista_periodi_Creditori = Nothing
    m_calcolato = False
    m_calcolato_enucleato = False
    m_fidi_calcolati = False
    m_calcola_extra = False
    m_master_tassi_debito = Nothing
    m_master_tassi_credito = Nothing
    m_master_CMS = Nothing
    m_movimenti_complessivi = Nothing
    m_scalare_complessivo = Nothing
    ' m_movimenti_enucleanti stays Nothing here. contabilizza_periodo passes it to
    ' List.AddRange, which throws ArgumentNullException on Nothing, so it must be assigned
    ' before any period is booked.
    m_movimenti_enucleanti = Nothing
    m_postergati_complessivi = 0
    m_credito_imposta = 0
    m_silent_mode = False
  End Sub
#End Region

#Region "Proprietà pubbliche"
  Public ReadOnly Property parametri() As dati_calcolo_banca
    Get
      Return m_parametri
    End Get
  End Property

  ''' <summary>
  ''' True only when a calculation was flagged done and the account still reports itself
  ''' consistent. If the account later becomes inconsistent this turns False without m_calcolato
  ''' changing.
  ''' </summary>
  Public Property IsCalcolato() As Boolean
    Get
      If IsNothing(m_conto) Then
        Return False
      End If
      If Not m_calcolato Then
        Return False
      End If

      'effettua un paio di controlli
      If Not m_conto.IsConsistente Then
        Return False
      Else
        Return True
      End If
    End Get
    Set(ByVal l_calcolato As Boolean)
      ' Stores the flag only. Setting True does not make the getter return True while the
      ' account is inconsistent.
      m_calcolato = l_calcolato
    End Set
  End Property

  ''' <summary>
  ''' Also requires IsCalcolato, so clearing the main flag hides the enucleated result too.
  ''' </summary>
  Public ReadOnly Property IsCalcolatoEnucleato() As Boolean
    Get
      If IsNothing(m_conto) Then
        Return False
      End If
      If Not IsCalcolato Then
        Return False
      End If
      If Not m_calcolato_enucleato Then
        Return False
      End If
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Needs m_fidi_calcolati, m_calcolato and a consistent account; any one missing gives False.
  ''' </summary>
  Public Property IsFidiCalcolati() As Boolean
    Get
      If IsNothing(m_conto) Then
        Return False
      End If

      If Not m_fidi_calcolati Then
        Return False
      End If

      'i fidi possono essere calcolati solo se il conto è stato calcolato
      '  e se il conto è consistente
      If Not m_calcolato Then
        Return False
      End If
      If Not m_conto.IsConsistente Then
        Return False
      End If

      Return True
    End Get
    Set(ByVal l_fidi_calcolati As Boolean)
      m_fidi_calcolati = l_fidi_calcolati
    End Set
  End Property

  ''' <summary>
  ''' Returns Nothing until IsCalcolato is True, so callers must check for it.
  ''' </summary>
  Public ReadOnly Property scalare_complessivo() As List(Of riga_scalare)
    Get
      If Not IsCalcolato Then
        Return Nothing
      End If
      Return m_scalare_complessivo
    End Get
  End Property

  Public ReadOnly Property movimenti_complessivi() As List(Of riga_movimenti)
    Get
      If Not IsCalcolato Then
        Return Nothing
      End If
      Return m_movimenti_complessivi
    End Get
  End Property

  Public ReadOnly Property postergati_complessivi() As Long
    Get
      Return m_postergati_complessivi
    End Get
  End Property

  ''' <summary>
  ''' Returns the internal array itself, not a copy, indexed as (year - 1900, quarter - 1,
  ''' tipo_competenza). A caller writing into it changes this object's results.
  ''' </summary>
  Public ReadOnly Property competenze() As riga_movimenti(,,)
    Get
      Return m_competenze
    End Get
  End Property

  Public ReadOnly Property competenze_extra() As riga_movimenti(,,)
    Get
      Return m_competenze_extra
    End Get
  End Property

  Public ReadOnly Property dettagli_creditori() As dati_creditori(,)
    Get
      Return m_dettagli_creditori
    End Get
  End Property

  Public ReadOnly Property competenze_enucleate() As Long(,)
    Get
      Return m_competenze_enucleate
    End Get
  End Property

  Public ReadOnly Property competenze_enucleate_totali() As Long
    Get
      Return m_competenze_enucleate_totali
    End Get
  End Property

  Public ReadOnly Property movimenti_enucleanti() As List(Of riga_movimenti)
    Get
      Return m_movimenti_enucleanti
    End Get
  End Property

  Public ReadOnly Property credito_imposta() As Integer
    Get
      Return m_credito_imposta
    End Get
  End Property

  Public Property esegui_silente() As Boolean
    Get
      Return m_silent_mode
    End Get
    Set(ByVal value As Boolean)
      m_silent_mode = value
    End Set
  End Property

#End Region


#Region "Variabili globali delle classe"
  'parametri di calcolo della banca
  Private m_parametri As dati_calcolo_banca

  'conto che si andrà a calcolare
  Private m_conto As dati_conto
  'indica se si è già calcolato il conto o meno
  Private m_calcolato As Boolean
  'indica se è stato calcolato il conto enucleato
  Private m_calcolato_enucleato As Boolean
  'indica se si è calcolata la competenza degli affidamenti o meno
  Private m_fidi_calcolati As Boolean

  'liste necessarie all'enucleazione del conto
  Private m_movimenti_enucleanti As List(Of riga_movimenti)

  ''' <summary>
  ''' Quarterly arrays are sized (200, 3) and addressed as (year - 1900, quarter - 1), covering
  ''' 1900 to 2100. For example, the third quarter of 2008 is cell (108, 2). A year outside that
  ''' range raises IndexOutOfRangeException.
  ''' </summary>
  Private m_competenze_enucleate(200, 3) As Long
  Private m_competenze_enucleate_totali As Long

  'competenze e capitalizzazioni
  Private m_capitalizzazioni_creditori(200, 3) As List(Of riga_movimenti)
  Private m_capitalizzazioni_debitori(200, 3) As List(Of riga_movimenti)
  Private m_capitalizzazioni_CMS(200, 3) As List(Of riga_movimenti)
  Private m_capitalizzazioni_spese(200, 3) As List(Of riga_movimenti)
  Private m_capitalizzazioni_valuta(200, 3) As Byte

  ''' <summary>
  ''' The third index takes a tipo_competenza value such as tasso_debito or CMS, so each quarter
  ''' holds one row per kind of charge.
  ''' </summary>
  Private m_competenze(200, 3, 2) As riga_movimenti
  Private m_competenze_extra(200, 3, 2) As riga_movimenti

  'creditori
  Private m_dettagli_creditori(200, 3) As dati_creditori

  'debitori precedenti="chi ci ha debitato prima", "chi ha aperto la sua posizione debitoria prima"
  Private creditori_precedenti_LUT(200, 3) As Double
  ''' <summary>
  ''' Running state handed to Aggiorna_liquidazioni for each kind of charge. The extra path keeps
  ''' its own tables so intra and extra amounts do not mix.
  ''' </summary>
  Private debitori_precedenti_LUT(200, 3) As Double
  Private CMS_precedenti_LUT(200, 3) As Double
  Private debitori_precedenti_extra_LUT(200, 3) As Double
  Private CMS_precedenti_extra_LUT(200, 3) As Double

  'liste di periodi di capitalizzazione (generico per debitori\CMS\spese e per creditori)
  Private m_lista_periodi_DebCMSSpese As List(Of dati_periodo)
  Private m_lista_periodi_Creditori As List(Of dati_periodo)

  'lista dei movimenti complessivi del conto
  Private m_movimenti_complessivi As List(Of riga_movimenti)
  Private m_scalare_complessivo As List(Of riga_scalare)
  Private m_postergati_complessivi As Long

  Private m_scalare_trimestre(200, 3) As List(Of riga_scalare)
  Private m_postergati_trimestre(200, 3) As Long
  Private m_saldo_finale_trimestre(200, 3) As Long


  ' se si deve calcolare la matrice degli estremi
  Private m_calcola_extra As Boolean

  'tasso master e relativo giorno master per debitori e creditori
  Private m_master_tassi_debito As List(Of riga_valori_competenza)
  Private m_master_tassi_credito As List(Of riga_valori_competenza)
  'CMS master e relativo giorno master per debitori e creditori
  Private m_master_CMS As List(Of riga_valori_competenza)

  'credito di imposta
  Private m_credito_imposta As Integer

  'modalità silente
  Private m_silent_mode As Boolean

  'griglia e formato di visualizzazione
  Private m_formato As tipo_formato
  Private m_tipo_valuta As Byte
  Private m_row_index As Integer
  Private m_col_index As Integer
#End Region


  ''' <summary>
  ''' Determina se un determinato trimestre è capitalizzato oppure no
  ''' </summary>
  ''' <param name="l_anno">anno del trimestre</param>
  ''' <param name="l_quarto">trimestre</param>
  ''' <returns>vero o falso a seconda che un determinato trimestre sia o no capitalizzato</returns>
  Public Function trimestre_capitalizzato(ByVal l_anno As Integer, _
                                          ByVal l_quarto As Byte) As Boolean
    ' True when at least one of the four capitalisation lists exists for the quarter. l_quarto
    ' must be 1 to 4 and l_anno 1900 to 2100, otherwise the array index throws.
    Return Not (IsNothing(m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1)) _
          And IsNothing(m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)) _
          And IsNothing(m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1)) _
          And IsNothing(m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1)))
  End Function

#Region "Calcolo banca: procedure di capitalizzazione"

  ''' <summary>
  ''' Effettua la contabilizzazione degli interessi di un determinato periodo, all'interno di un 
  ''' trimestre del conto
  ''' </summary>
  Private Sub contabilizza_periodo(ByVal lista_periodi_corrente As List(Of dati_periodo), _
                                   ByVal index_periodo As Integer, _
                                   ByVal lista_trimestri As List(Of dati_trimestre), _
                                   ByVal index_trimestre As Integer, _
                                   ByVal ultima_data_possibile As Date, _
                                   ByVal contabilizza_DebCMSSpese As Boolean, _
                                   ByVal contabilizza_Cred As Boolean, _
                                   ByRef l_credito_imposta As Integer, _
                                   ByRef l_orfani_cred As Boolean, _
                                   ByRef l_orfani_deb As Boolean, _
                                   ByRef l_orfani_CMS As Boolean, _
                                   Optional ByVal l_lista_fidi As List(Of riga_condizioni_competenza) = Nothing, _
                                   Optional ByVal saldo_globale_debitori As Long = 0, _
                                   Optional ByVal saldo_globale_CMS As Long = 0, _
                                   Optional ByVal saldo_globale_spese As Long = 0)
    'dichiara lo scalare del periodo
    Dim scalare_periodo As List(Of riga_scalare) = Nothing

    'dichiara le classi cumulanti le competenze del trimestre (DebCMS e creditori)
    Dim competenza_globale_DebCMS As New dati_competenze()
    Dim competenza_globale_Cred As New dati_competenze()

    ' dichiara il trimestre corrente nel quale si deve contabilizzare
    Dim trimestre_corrente As dati_trimestre = lista_trimestri(index_trimestre)

    'dichiara un periodo corrente che è uguale all'indice passato
    Dim periodo_corrente As dati_periodo = lista_periodi_corrente(index_periodo)

    'dichiara la data di fine capitalizzazione (solare)
    Dim data_fine_capitalizzazione_periodo As Date
    'dichiara anno e trimestre di inizio del periodo e di capitalizzazione
    Dim anno_iniziale_periodo As Integer
    Dim quarto_iniziale_periodo As Byte
    Dim anno_fine_capitalizzazione As Integer
    Dim quarto_fine_capitalizzazione As Byte

    ' dichiara anno e trimestre del trimestre corrente
    Dim anno_trimestre_corrente As Integer
    Dim quarto_trimestre_corrente As Byte

    'dichiara le date di fine e inizio del periodo in esame
    Dim data_finale_periodo As Date
    Dim data_iniziale_periodo_prec As Date

    'usati per l'enucleazione degli interessi e delle spese
    Dim lista_movimenti_enucleati As List(Of riga_movimenti)

    Dim index_trimestre_inizio As Integer
    Dim index_trimestre_fine As Integer
    Dim index_trimestre_prec_inizio As Integer
    Dim index_trimestre_prec_fine As Integer
    Dim indice_trovato_prec_fine As Byte
    Dim lista_movimenti_periodo_precedente As List(Of riga_movimenti)
    Dim lista_movimenti_periodo As List(Of riga_movimenti)

    'saldo finale del periodo precedente
    Dim saldo_precedente_movimenti_periodo As Long
    Dim postergati_periodo As Long
    Dim data_postergati As Date

    Dim interessi_competenza As dati_competenze
    Dim importo_intra_finale As Long
    Dim importo_extra_finale As Long

    'calcola la data di fine capitalizzazione
    data_fine_capitalizzazione_periodo = data_fine_capitalizzazione(periodo_corrente.anno_capital, periodo_corrente.quarto_capital)

    'confronta la data di fine capitalizzazione con quella dell'ultimo movimento possibile
    If Date.Compare(data_fine_capitalizzazione_periodo, ultima_data_possibile) <= 0 Then
      'fine capitalizzazione definita da anno e trimestre del periodo corrente
      anno_fine_capitalizzazione = periodo_corrente.anno_capital
      quarto_fine_capitalizzazione = periodo_corrente.quarto_capital
    Else
      'fine capitalizzazione definita dall'ultima data possibile
      data_fine_capitalizzazione_periodo = ultima_data_possibile
      trova_trimestre_capitalizzazione(data_fine_capitalizzazione_periodo, anno_fine_capitalizzazione, _
                                       quarto_fine_capitalizzazione)
    End If

    'prende anno e trimestre iniziali del periodo corrente
    anno_iniziale_periodo = periodo_corrente.anno_iniziale
    quarto_iniziale_periodo = periodo_corrente.quarto_iniziale
    'prende l'anno del trimestre corrente
    anno_trimestre_corrente = lista_trimestri(index_trimestre).anno
    quarto_trimestre_corrente = lista_trimestri(index_trimestre).quarto
    ' Only the fields copied above are used from here on; later code reads periods from
    ' lista_periodi_corrente by index.
    periodo_corrente = Nothing

    'aggiunge i movimenti del conto e quelli enucleanti alla lista dei movimenti enucleati
    lista_movimenti_enucleati = New List(Of riga_movimenti)
    ' The merged list is a new list, so sorting and clearing it below leave
    ' m_conto.lista_movimenti and m_movimenti_enucleanti unchanged.
    lista_movimenti_enucleati.AddRange(m_conto.lista_movimenti)
    lista_movimenti_enucleati.AddRange(m_movimenti_enucleanti)

    'ordina per data operazione e valuta
    lista_movimenti_enucleati.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

    ' trova la data di fine dell'ultimo trimestre da considerare 
    ' per le operazioni (es: 30/9 o 31/12)
    comparatore.data_confronto = dati_trimestre.data_fine_solare(anno_trimestre_corrente, quarto_trimestre_corrente)
    ' The predicates below compare against comparatore.data_confronto, so it must be set before
    ' every search. Here the cutoff is the calendar end of the current quarter, clamped to
    ' ultima_data_possibile.
    If Date.Compare(comparatore.data_confronto, ultima_data_possibile) > 0 Then
      comparatore.data_confronto = ultima_data_possibile
    End If

    'trova l'ultimo movimento non successivo
    index_trimestre_fine = lista_movimenti_enucleati.FindLastIndex( _
                  AddressOf comparatore.OperazioneMovimentiNonSuccessiva)

    'trova il primo movimento non precedente all'inizio del periodo
    comparatore.data_confronto = dati_trimestre.data_inizio_solare(anno_iniziale_periodo, quarto_iniziale_periodo)
    ' Adding 1 turns "last movement before the start" into "first movement from the start". With
    ' no movement before the start, this is 0.
    index_trimestre_inizio = lista_movimenti_enucleati.FindLastIndex( _
                  AddressOf comparatore.OperazioneMovimentiPrecedente) + 1

    'ritaglia la lista da index_trimestre_inizio a index_trimestre_fine compresi
    'se index_trimestre_fine-index_trimestre_inizio+1>0
    lista_movimenti_periodo_precedente = New List(Of riga_movimenti)
    ' The count is end minus start plus one. For example, start 5 and end 3 give -1, and the
    ' slice stays empty.
    If index_trimestre_fine - index_trimestre_inizio + 1 > 0 Then
      lista_movimenti_periodo_precedente.AddRange(lista_movimenti_enucleati.GetRange( _
        index_trimestre_inizio, index_trimestre_fine - index_trimestre_inizio + 1))
    End If

    ' Movements booked in this span may carry value dates in earlier periods, which changes
    ' those periods' balances. Walking back to the period holding the earliest value date makes
    ' the loop below recompute all of them.
    index_trimestre_prec_inizio = index_periodo
    'trova il primo periodo interessato dalle valute dei movimenti
    If (lista_movimenti_periodo_precedente.Count > 0) Then
      'ordina per data valuta
      lista_movimenti_periodo_precedente.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)

      ' torna indietro finché la valuta minima precede l'inizio del periodo
      While (index_trimestre_prec_inizio > 0 AndAlso Date.Compare(lista_movimenti_periodo_precedente.Item(0).valuta, _
      dati_trimestre.data_inizio_contabile(lista_periodi_corrente(index_trimestre_prec_inizio).anno_iniziale, _
                                   lista_periodi_corrente(index_trimestre_prec_inizio).quarto_iniziale)) < 0)
        'decrementa l'indice del periodo precedente
        index_trimestre_prec_inizio -= 1
      End While
      'ripulisce la lista precedente
      lista_movimenti_periodo_precedente.Clear()
    End If

    lista_movimenti_periodo_precedente = Nothing

    'aggiunge i movimenti fino al trimestre corrente alla lista 
    lista_movimenti_periodo_precedente = New List(Of riga_movimenti)
    ' Takes every movement booked up to the cutoff, because the per-period slicing below is by
    ' value date, and a movement booked late can fall in an earlier period. With
    ' index_trimestre_fine at -1 the count is 0 and the list is empty.
    lista_movimenti_periodo_precedente.AddRange(lista_movimenti_enucleati.GetRange(0, index_trimestre_fine + 1))

    ' ordina la lista in base al tipo di saldi CMS del trimestre
    If (trimestre_corrente.saldi_CMS = tipo_saldi_CMS.prima_avere) Then
      'scalare avere, si ordina anche per rettifiche banca
      lista_movimenti_periodo_precedente.Sort(AddressOf comparatore.ComparaMovimentiByDataValutaPrimaAvereRettBanca)
    ElseIf (trimestre_corrente.saldi_CMS = tipo_saldi_CMS.prima_dare) Then
      'scalare dare
      lista_movimenti_periodo_precedente.Sort(AddressOf comparatore.ComparaMovimentiByDataValutaPrimaDareRettBanca)
    Else
      'scalare neutro ordina solo per data valuta
      lista_movimenti_periodo_precedente.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
    End If

    ' trova l'ultimo movimento con valuta non successiva alla fine contabile del trimestre
    comparatore.data_confronto = dati_trimestre.data_fine_contabile(anno_trimestre_corrente, quarto_trimestre_corrente)
    ' Movements valued after the accounting end of the current quarter are dropped. If none
    ' qualify, the index is -1 and the whole list is removed.
    index_trimestre_fine = lista_movimenti_periodo_precedente.FindLastIndex( _
                  AddressOf comparatore.ValutaMovimentiNonSuccessiva)

    'elimina dalla lista i movimenti dopo la data di fine contabile
    If lista_movimenti_periodo_precedente.Count - index_trimestre_fine - 1 > 0 Then
      lista_movimenti_periodo_precedente.RemoveRange(index_trimestre_fine + 1, _
        lista_movimenti_periodo_precedente.Count - index_trimestre_fine - 1)
    End If

    'svuota e dealloca i movimenti della lista principale
    If (lista_movimenti_enucleati.Count > 0) Then
      lista_movimenti_enucleati.Clear()
    End If
    lista_movimenti_enucleati = Nothing

    ' ciclo sui periodi 
    While index_trimestre_prec_inizio <= index_periodo

      ' Period 0 opens from zero.
      If index_trimestre_prec_inizio > 0 Then
        'utilizza il saldo finale del periodo precedente
        saldo_precedente_movimenti_periodo = lista_periodi_corrente(index_trimestre_prec_inizio - 1).saldo_scalare_finale
      Else
        'utilizza 0 se non c'è un periodo precedente
        saldo_precedente_movimenti_periodo = 0
      End If

      With lista_periodi_corrente(index_trimestre_prec_inizio)

        ' index_trimestre_prec_fine holds a year and indice_trovato_prec_fine a quarter. The
        ' current period is cut at the current quarter; earlier periods run to their own end
        ' quarter.
        If index_trimestre_prec_inizio = index_periodo Then
          'nell'ultimo periodo si usano anno e trimestre correnti
          index_trimestre_prec_fine = anno_trimestre_corrente
          indice_trovato_prec_fine = quarto_trimestre_corrente
        Else
          'altrimenti si usano anno e trimestre di fine periodo
          index_trimestre_prec_fine = .anno_finale
          indice_trovato_prec_fine = .quarto_finale
        End If
        data_finale_periodo = dati_trimestre.data_fine_solare(index_trimestre_prec_fine, indice_trovato_prec_fine)

        ' When the period ends after ultima_data_possibile, both the value cutoff and the period
        ' end become that date. Otherwise the cutoff is the accounting end of the quarter.
        If (Date.Compare(data_finale_periodo, ultima_data_possibile) <= 0) Then
          'se il periodo finisce prima dell'ultima data possibile
          '   prende come data di valuta la fine contabile del trimestre
          comparatore.data_confronto = _
              dati_trimestre.data_fine_contabile(index_trimestre_prec_fine, indice_trovato_prec_fine)
        Else
          'se il periodo finisce dopo l'ultima data possibile
          'prende come data di valuta l'ultima data possibile
          comparatore.data_confronto = ultima_data_possibile
          'ed imposta così la fine del periodo
          data_finale_periodo = DateAdd(DateInterval.Day, 0, ultima_data_possibile)
        End If

        'cerca l'ultimo movimento con valuta non successiva
        index_trimestre_fine = lista_movimenti_periodo_precedente.FindLastIndex( _
                      AddressOf comparatore.ValutaMovimentiNonSuccessiva)

        'prende la data di inizio periodo contabile
        data_iniziale_periodo_prec = dati_trimestre.data_inizio_contabile(.anno_iniziale, _
                                                                            .quarto_iniziale)
        comparatore.data_confronto = data_iniziale_periodo_prec

        'trova il primo movimento non precedente all'inizio periodo
        index_trimestre_inizio = lista_movimenti_periodo_precedente.FindLastIndex( _
                      AddressOf comparatore.ValutaMovimentiPrecedente) + 1
        'ritaglia la lista da index_trimestre_inizio a index_trimestre_fine compresi
        lista_movimenti_periodo = New List(Of riga_movimenti)
        If index_trimestre_fine - index_trimestre_inizio + 1 > 0 Then
          lista_movimenti_periodo.AddRange(lista_movimenti_periodo_precedente.GetRange( _
            index_trimestre_inizio, index_trimestre_fine - index_trimestre_inizio + 1))
        End If

        'crea lo scalare del periodo
        Call Crea_scalare_periodo(scalare_periodo, _
                                  lista_movimenti_periodo, _
                                  saldo_precedente_movimenti_periodo, _
                                  data_iniziale_periodo_prec, data_finale_periodo, _
                                  postergati_periodo, _
                                  data_postergati, _
                                  lista_trimestri(index_trimestre).saldi_CMS)

        ' cerca se la competenza è già presente all'interno del trimestre corrente
        Dim periodo_gia_fatto As Boolean = False

        ' A competence already stored with the same start, end and capitalisation quarter is
        ' reused and updated in place rather than added twice. All six fields must match.
        interessi_competenza = Nothing
        For Each competenza_presente As dati_competenze In _
          lista_trimestri(index_trimestre).lista_competenze_calcolo_banca
          If competenza_presente.anno_iniziale = .anno_iniziale And _
          competenza_presente.quarto_iniziale = .quarto_iniziale And _
          competenza_presente.anno_finale = index_trimestre_prec_fine And _
          competenza_presente.quarto_finale = indice_trovato_prec_fine And _
          competenza_presente.anno_capital = anno_fine_capitalizzazione And _
          competenza_presente.quarto_capital = quarto_fine_capitalizzazione Then
            interessi_competenza = competenza_presente
            periodo_gia_fatto = True
            Exit For
          End If
        Next

        ' Debit interest takes no postponed amounts; only the CMS call receives
        ' postergati_periodo and its date.
        If contabilizza_DebCMSSpese = True Then

          'debitori
          Calcola_Interessi(interessi_competenza, tipo_competenza.tasso_debito, _
            scalare_periodo, m_master_tassi_debito, Me.m_parametri.offset_decorrenza, m_calcola_extra, l_orfani_deb, _
            0, Date.MinValue)

          'CMS
          Calcola_Interessi(interessi_competenza, tipo_competenza.CMS, _
            scalare_periodo, m_master_CMS, Me.m_parametri.offset_decorrenza, m_calcola_extra, l_orfani_CMS, _
            postergati_periodo, data_postergati)
        End If

        'creditori
        If contabilizza_Cred = True Then

          ' Credit interest never computes extra amounts, whatever m_calcola_extra is.
          Calcola_Interessi(interessi_competenza, tipo_competenza.tasso_credito, _
            scalare_periodo, m_master_tassi_credito, _
            Me.m_parametri.offset_decorrenza, False, l_orfani_cred, 0, Date.MinValue)

        End If

        'controlla se è stato fatto
        If periodo_gia_fatto = False Then
          'salva le diverse date di inizio e fine periodo
          interessi_competenza.anno_iniziale = .anno_iniziale
          interessi_competenza.quarto_iniziale = .quarto_iniziale
          interessi_competenza.anno_finale = index_trimestre_prec_fine
          interessi_competenza.quarto_finale = indice_trovato_prec_fine
          interessi_competenza.anno_capital = anno_fine_capitalizzazione
          interessi_competenza.quarto_capital = quarto_fine_capitalizzazione
        End If

        ' The last argument is True for every period before the current one.
        If contabilizza_DebCMSSpese = True Then
          'Aggiorna Liquidazioni debitori intra
          Aggiorna_liquidazioni(interessi_competenza.dettagli_debitori, _
              lista_trimestri(index_trimestre).liquidazione_debitori, _
          interessi_competenza.anno_finale, interessi_competenza.quarto_finale, _
          debitori_precedenti_LUT, Not (index_trimestre_prec_inizio = index_periodo))

          Aggiorna_liquidazioni(interessi_competenza.dettagli_CMS, _
            lista_trimestri(index_trimestre).liquidazione_CMS, _
            interessi_competenza.anno_finale, interessi_competenza.quarto_finale, _
            CMS_precedenti_LUT, Not (index_trimestre_prec_inizio = index_periodo))

          ' Extra liquidations go into the same quarter lists as intra ones, but with separate
          ' LUTs.
          If m_calcola_extra = True Then
            'Aggiorna Liquidazioni Extra (debitori e CMS)
            Aggiorna_liquidazioni(interessi_competenza.dettagli_debitori_extra, _
                lista_trimestri(index_trimestre).liquidazione_debitori, _
                interessi_competenza.anno_finale, interessi_competenza.quarto_finale, _
                debitori_precedenti_extra_LUT, Not (index_trimestre_prec_inizio = index_periodo))

            Aggiorna_liquidazioni(interessi_competenza.dettagli_CMS_extra, _
              lista_trimestri(index_trimestre).liquidazione_CMS, _
              interessi_competenza.anno_finale, interessi_competenza.quarto_finale, _
              CMS_precedenti_extra_LUT, Not (index_trimestre_prec_inizio = index_periodo))
          End If

          'somma la competenza del periodo a quella globale DebCMS
          competenza_globale_DebCMS.somma_competenza(interessi_competenza)

          'aggiunge le spese usura
          If (index_trimestre_prec_inizio = index_periodo) Then
            Dim somma_spese_usura As Long = 0
            If lista_trimestri(index_trimestre).aggiungi_spese_usura = True Then
              'somma come spese usura tutte le spese usura pagate in questo trimestre
              For Each riga As riga_movimenti In lista_trimestri(index_trimestre).lista_movimenti
                If riga_movimenti.Is_spese_usura(riga.descrizione) = True Then
                  ' The net usury charge is avere minus dare plus the bank adjustment; it is
                  ' passed negated below.
                  somma_spese_usura += riga.avere - riga.dare + riga.rettifica_banca
                End If
              Next

              ' Lira quarters go through Converti_Lira2Euro before the amounts are combined.
              If lista_trimestri(index_trimestre).tipo_valuta = tipo_valuta.lira Then
                riga_valori_competenza.Converti_Lira2Euro(somma_spese_usura)
              End If
            End If

            'prende le spese per la capitalizzazione dell'usura di questo trimestre
            Dim spese_usura_trimestre_convertite As Long
            spese_usura_trimestre_convertite = lista_trimestri(index_trimestre).spese_usura

            If lista_trimestri(index_trimestre).tipo_valuta = tipo_valuta.lira Then
              riga_valori_competenza.Converti_Lira2Euro(spese_usura_trimestre_convertite)
            End If

            lista_trimestri(index_trimestre).Imposta_dati_usura_calcolo_banca( _
                            interessi_competenza, _
                            postergati_periodo, _
                            VALUTA_EURO, _
                            True, _
                            spese_usura_trimestre_convertite, _
                            -somma_spese_usura)

          Else
            For index_trimestre_temp As Integer = index_trimestre - 1 To 0 Step -1
              If lista_trimestri(index_trimestre_temp).anno = index_trimestre_prec_fine And _
                 lista_trimestri(index_trimestre_temp).quarto = indice_trovato_prec_fine Then
                lista_trimestri(index_trimestre_temp).Imposta_dati_usura_calcolo_banca( _
                                interessi_competenza, _
                                postergati_periodo, _
                                VALUTA_EURO, _
                                False, _
                                0, _
                                0)
                Exit For
              End If
            Next
          End If
        End If

        If contabilizza_Cred = True Then
          'Aggiorna liquidazione creditori
          Aggiorna_liquidazioni(interessi_competenza.dettagli_creditori, _
                                lista_trimestri(index_trimestre).liquidazione_creditori, _
                            interessi_competenza.anno_finale, interessi_competenza.quarto_finale, _
                            creditori_precedenti_LUT, Not (index_trimestre_prec_inizio = index_periodo))
          'somma la competenza del periodo a quella globale dei creditori
          competenza_globale_Cred.somma_competenza(interessi_competenza)
        End If

        'aggiunge la competenza alla lista se non era già presente
        If periodo_gia_fatto = False Then
          lista_trimestri(index_trimestre).Aggiungi_competenze_calcolo_banca(interessi_competenza)
        End If

        lista_trimestri(index_trimestre).competenze_calcolo_banca_valide = True
        interessi_competenza = Nothing

        'imposta il saldo scalare finale del periodo
        If (scalare_periodo.Count > 0) Then
          .saldo_scalare_finale = scalare_periodo(scalare_periodo.Count - 1).saldi
          scalare_periodo.Clear()
        ElseIf (index_trimestre_prec_inizio > 0) Then
          'se lo scalare è vuoto imposta il precedente
          .saldo_scalare_finale = lista_periodi_corrente(index_trimestre_prec_inizio - 1).saldo_scalare_finale
        Else
          'vale zero se non c'è scalare
          .saldo_scalare_finale = 0
        End If
        scalare_periodo = Nothing

        'svuota i movimenti della lista del periodo
        If (lista_movimenti_periodo.Count > 0) Then
          lista_movimenti_periodo.Clear()
        End If
        lista_movimenti_periodo = Nothing

      End With

      index_trimestre_prec_inizio += 1
    End While

    ' Quarterly totals are written to the current quarter's cells, not to the capitalisation
    ' quarter's.
    If contabilizza_DebCMSSpese = True Then
      'copia i dati nelle capitalizzazioni trimestrali dei debitori
      Aggiorna_capitalizzazioni_debitori(competenza_globale_DebCMS.dettagli_debitori.interessi_competenza, _
                                         m_capitalizzazioni_debitori, _
                                         m_competenze, _
                                         tipo_rimessa.mai, _
                                         anno_iniziale_periodo, quarto_iniziale_periodo, _
                                         anno_trimestre_corrente, quarto_trimestre_corrente, _
                                         anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                         m_calcola_extra, "(intra)")
      'calcolo cumulativo dei valori extra
      If m_calcola_extra = True Then
        Aggiorna_capitalizzazioni_debitori(competenza_globale_DebCMS.dettagli_debitori_extra.interessi_competenza, _
                                           m_capitalizzazioni_debitori, _
                                           m_competenze_extra, _
                                           tipo_rimessa.mai, _
                                           anno_iniziale_periodo, quarto_iniziale_periodo, _
                                           anno_trimestre_corrente, quarto_trimestre_corrente, _
                                           anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                           True, "(extra)")
        'imposta i dati cumulativi della competenza finale
        AggiustaRipartizione(-saldo_globale_debitori, _
                             competenza_globale_DebCMS.dettagli_debitori.interessi_competenza, _
                             competenza_globale_DebCMS.dettagli_debitori_extra.interessi_competenza, _
                             importo_intra_finale, importo_extra_finale, True)
        ' The cell is cloned before its amounts are overwritten, so the object stored there
        ' before, and any other reference to it, keeps its old values. A positive amount goes to
        ' dare and a negative one to avere as its magnitude: -1250 gives dare 0, avere 1250.
        If Not IsNothing(m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori)) Then
          m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori) = _
            m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori).Clone()
          With m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori)
            If importo_intra_finale >= 0 Then
              .dare = importo_intra_finale
              .avere = 0
            Else
              .dare = 0
              .avere = -importo_intra_finale
            End If
          End With
        End If

        If Not IsNothing(m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori)) Then
          m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori) = _
            m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori).Clone()
          With m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.debitori)
            If importo_extra_finale >= 0 Then
              .dare = importo_extra_finale
              .avere = 0
            Else
              .dare = 0
              .avere = -importo_extra_finale
            End If
          End With
        End If
      End If

      'copia i dati nelle capitalizzazioni trimestrali delle CMS
      Aggiorna_capitalizzazioni_CMS(competenza_globale_DebCMS.dettagli_CMS.interessi_competenza, _
                                         m_capitalizzazioni_CMS, _
                                         m_competenze, _
                                         tipo_rimessa.mai, _
                                         anno_iniziale_periodo, quarto_iniziale_periodo, _
                                         anno_trimestre_corrente, quarto_trimestre_corrente, _
                                         anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                         m_calcola_extra, "(intra)")
      'calcolo cumulativo dei valori extra
      If m_calcola_extra = True Then
        Aggiorna_capitalizzazioni_CMS(competenza_globale_DebCMS.dettagli_CMS_extra.interessi_competenza, _
                                           m_capitalizzazioni_CMS, _
                                           m_competenze_extra, _
                                           tipo_rimessa.mai, _
                                           anno_iniziale_periodo, quarto_iniziale_periodo, _
                                           anno_trimestre_corrente, quarto_trimestre_corrente, _
                                           anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                           True, "(extra)")
        'imposta i dati cumulativi della competenza finale
        AggiustaRipartizione(-saldo_globale_CMS, _
                             competenza_globale_DebCMS.dettagli_CMS.interessi_competenza, _
                             competenza_globale_DebCMS.dettagli_CMS_extra.interessi_competenza, _
                           importo_intra_finale, importo_extra_finale, True)

        If Not IsNothing(m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS)) Then
          m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS) = _
            m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS).Clone()
          With m_competenze(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS)
            If importo_intra_finale >= 0 Then
              .dare = importo_intra_finale
              .avere = 0
            Else
              .dare = 0
              .avere = -importo_intra_finale
            End If
          End With
        End If

        If Not IsNothing(m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS)) Then
          m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS) = _
            m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS).Clone()
          With m_competenze_extra(anno_trimestre_corrente - ANNO_OFFSET, quarto_trimestre_corrente - 1, indice_competenza.CMS)
            If importo_extra_finale >= 0 Then
              .dare = importo_extra_finale
              .avere = 0
            Else
              .dare = 0
              .avere = -importo_extra_finale
            End If
          End With
        End If

      End If

      ' Without extra calculation the whole charge counts as intra. The amount is negated here
      ' and again when passed below, so a saldo_globale_spese of 300 gives -300 here and 300 to
      ' the capitalisation.
      If m_calcola_extra = False Then
        importo_intra_finale = -saldo_globale_spese
      Else
        ' postergati_periodo and data_postergati hold the values from the loop's last pass,
        ' which is always the current period.
        RipartisciSpeseIntraExtra((-saldo_globale_spese), _
                  postergati_periodo, data_postergati, _
                  l_lista_fidi, importo_intra_finale, importo_extra_finale)

        'imposta i dati trovati 
        lista_trimestri(index_trimestre).spese_intra_calcolo_banca = importo_intra_finale
        lista_trimestri(index_trimestre).spese_extra_calcolo_banca = importo_extra_finale
      End If

      'copia i dati nelle capitalizzazioni trimestrali delle spese
      Aggiorna_capitalizzazioni_spese(-importo_intra_finale, _
                                         m_capitalizzazioni_spese, _
                                         m_competenze, _
                                         tipo_rimessa.mai, _
                                         anno_iniziale_periodo, quarto_iniziale_periodo, _
                                         anno_trimestre_corrente, quarto_trimestre_corrente, _
                                         anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                         m_calcola_extra, "(intra)")
      'calcolo cumulativo dei valori extra
      If m_calcola_extra = True Then
        Aggiorna_capitalizzazioni_spese(-importo_extra_finale, _
                                           m_capitalizzazioni_spese, _
                                           m_competenze_extra, _
                                           tipo_rimessa.mai, _
                                           anno_iniziale_periodo, quarto_iniziale_periodo, _
                                           anno_trimestre_corrente, quarto_trimestre_corrente, _
                                           anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, _
                                           True, "(extra)")

      End If

      'imposta i dati della competenza DebCMS del trimestre corrente
      lista_trimestri(index_trimestre).competenza_globale_DebCMS_calcolo_banca = competenza_globale_DebCMS

    End If

    If (contabilizza_Cred = True) Then

      'copia i dati nelle capitalizzazioni trimestrali dei creditori
      Aggiorna_capitalizzazioni_creditori(competenza_globale_Cred.dettagli_creditori.interessi_competenza, _
                                         m_capitalizzazioni_creditori, _
                                         tipo_rimessa.saldo_neg_extra, _
                                         m_conto.get_aliquota_fiscale_trimestre(anno_fine_capitalizzazione, quarto_fine_capitalizzazione), _
                                         m_dettagli_creditori, _
                                         anno_iniziale_periodo, quarto_iniziale_periodo, _
                                         anno_trimestre_corrente, quarto_trimestre_corrente, _
                                         anno_fine_capitalizzazione, quarto_fine_capitalizzazione, data_fine_capitalizzazione_periodo, data_fine_capitalizzazione_periodo, False)

      'nel caso in cui uscisse una competenza negativa va ad incrementare il credito di imposta
      If competenza_globale_Cred.dettagli_creditori.interessi_competenza < 0 Then
        l_credito_imposta += 1
      End If

      'imposta i dati della competenza dei creditori del trimestre corrente
      lista_trimestri(index_trimestre).competenza_globale_Cred_calcolo_banca = competenza_globale_Cred
    End If

    ' rimuove le classi cumulanti le competenze nel trimestre corrente
    ' DebCMS
    If Not IsNothing(competenza_globale_DebCMS) Then
      competenza_globale_DebCMS = Nothing
    End If
    ' creditori
    If Not IsNothing(competenza_globale_Cred) Then
      competenza_globale_Cred = Nothing
    End If

    'svuota e dealloca la lista dei movimenti del periodo precedente
    If lista_movimenti_periodo_precedente.Count > 0 Then
      lista_movimenti_periodo_precedente.Clear()
    End If
    lista_movimenti_periodo_precedente = Nothing
  End Sub

#End Region


  ''' <summary>
  ''' Calcolo bancario delle competenze (interessi debitori e creditori, CMS, spese) su tutti i
  ''' trimestri consistenti del conto. controlla_licenza chiede la licenza (le chiamate interne
  ''' passano False); l_enucleato toglie dal conto le competenze a debito addebitate dalla banca;
  ''' l_lista_fidi, se non vuota, separa le competenze entro ed extra fido.
  ''' </summary>
  Public Function calcolo_bancario(ByVal controlla_licenza As Boolean, ByVal l_enucleato As Boolean, ByVal l_lista_fidi As List(Of riga_condizioni_competenza)) As Boolean
    Dim lista_trimestri As List(Of dati_trimestre)
    Dim index_periodo_DebCMSSpese As Integer = 0
    Dim index_periodo_Creditori As Integer = 0
    Dim l_credito_imposta As Integer = 0
    Dim credito_imposta_precedente As Integer
    Dim orfani_cred As Boolean = False
    Dim orfani_deb As Boolean = False
    Dim orfani_CMS As Boolean = False
    Dim trimestri_forzati As Boolean = False

    m_calcolato = False
    m_calcolato_enucleato = False
    m_fidi_calcolati = False
    Try
      If IsNothing(m_conto) Then
        If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A01, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        Return False
      End If
      If Not m_conto.IsConsistente Then
        If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A02, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        Return False
      End If
      If IsNothing(m_conto.lista_trimestri_consistenti) Then
        If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A03, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        Return False
      End If
      If controlla_licenza Then
        Dim messaggio As String = ""
        If Not funzioni_generali.Licenza_valida(messaggio) Then
          If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A21 & messaggio, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
          Return False
        End If
      End If

      'azzera i risultati del calcolo precedente
      m_calcola_extra = Not IsNothing(l_lista_fidi) AndAlso l_lista_fidi.Count > 0
      ReDim m_capitalizzazioni_creditori(200, 3)
      ReDim m_capitalizzazioni_debitori(200, 3)
      ReDim m_capitalizzazioni_CMS(200, 3)
      ReDim m_capitalizzazioni_spese(200, 3)
      ReDim m_capitalizzazioni_valuta(200, 3)
      ReDim m_competenze(200, 3, 2)
      ReDim m_competenze_extra(200, 3, 2)
      ReDim m_dettagli_creditori(200, 3)
      ReDim creditori_precedenti_LUT(200, 3)
      ReDim debitori_precedenti_LUT(200, 3)
      ReDim CMS_precedenti_LUT(200, 3)
      ReDim debitori_precedenti_extra_LUT(200, 3)
      ReDim CMS_precedenti_extra_LUT(200, 3)
      ReDim m_competenze_enucleate(200, 3)
      ReDim m_scalare_trimestre(200, 3)
      ReDim m_postergati_trimestre(200, 3)
      ReDim m_saldo_finale_trimestre(200, 3)
      m_competenze_enucleate_totali = 0
      m_credito_imposta = 0
      'le capitalizzazioni sono calcolate in euro
      For i As Integer = 0 To 200
        For j As Integer = 0 To 3
          m_capitalizzazioni_valuta(i, j) = VALUTA_EURO
        Next
      Next

      'movimenti enucleanti: annullano le competenze a debito associate ai movimenti del conto
      m_movimenti_enucleanti = New List(Of riga_movimenti)
      If l_enucleato Then
        Dim conto_aggiornato As Boolean
        If Not m_conto.Associa_competenze(conto_aggiornato, m_silent_mode, True) Then
          If Not m_silent_mode AndAlso MsgBox(stringhe_messaggi.MSG0x3A07, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.No Then
            Return False
          End If
        End If
        For Each movimento As riga_movimenti In m_conto.lista_movimenti
          If movimento.rettifica_ricalcolo <> 0 Then
            Dim riga As New riga_movimenti
            Dim anno_enucleato As Integer
            Dim quarto_enucleato As Byte
            If movimento.rettifica_ricalcolo > 0 Then
              riga.SetAllData(movimento.data, movimento.valuta, 0, movimento.rettifica_ricalcolo, tipo_operazione.storno_avere, tipo_rimessa.mai, 0, 0, movimento.data_disponibilità, "Enucleazione competenze", "")
            Else
              riga.SetAllData(movimento.data, movimento.valuta, -movimento.rettifica_ricalcolo, 0, tipo_operazione.storno_dare, tipo_rimessa.mai, 0, 0, movimento.data_disponibilità, "Enucleazione competenze", "")
            End If
            m_movimenti_enucleanti.Add(riga)
            dati_trimestre.trova_trimestre_solare(movimento.valuta, anno_enucleato, quarto_enucleato)
            m_competenze_enucleate(anno_enucleato - ANNO_OFFSET, quarto_enucleato - 1) += movimento.rettifica_ricalcolo
            m_competenze_enucleate_totali += movimento.rettifica_ricalcolo
          End If
        Next
      End If
      'l'associazione può aver riaggiornato il conto
      lista_trimestri = m_conto.lista_trimestri_consistenti

      'tassi master e periodi di capitalizzazione
      Genera_master_tassi(m_master_tassi_debito, m_conto.lista_tassi_debito, m_silent_mode, l_lista_fidi)
      Genera_master_tassi(m_master_tassi_credito, m_conto.lista_tassi_credito, m_silent_mode, l_lista_fidi)
      Genera_master_tassi(m_master_CMS, m_conto.lista_CMS, m_silent_mode, l_lista_fidi)
      dati_calcolo_banca.Definisci_periodi(m_conto.ultima_data_possibile, m_lista_periodi_Creditori, m_lista_periodi_DebCMSSpese, _
                                           m_parametri.soglia_passaggio_creditori, m_parametri.capital_variazione_creditori)

      'azzera le competenze dei trimestri e imposta le rettifiche della banca
      For Each trimestre As dati_trimestre In lista_trimestri
        Dim rettifica_interessi As Long = 0
        Dim rettifica_CMS As Long = 0
        trimestre.Reset_competenze_calcolo_banca()
        For pp As Integer = 3 To trimestre.lista_competenze_cartacee.Count - 1
          If trimestre.lista_competenze_cartacee(pp).descrizione = tipo_operazione.rettifica_interessi_banca Then
            rettifica_interessi += trimestre.lista_competenze_cartacee(pp).dare - trimestre.lista_competenze_cartacee(pp).avere
          ElseIf trimestre.lista_competenze_cartacee(pp).descrizione = tipo_operazione.rettifica_CMS_banca Then
            rettifica_CMS += trimestre.lista_competenze_cartacee(pp).dare - trimestre.lista_competenze_cartacee(pp).avere
          End If
        Next
        If trimestre.tipo_valuta = tipo_valuta.lira Then
          riga_valori_competenza.Converti_Lira2Euro(rettifica_interessi)
          riga_valori_competenza.Converti_Lira2Euro(rettifica_CMS)
        End If
        trimestre.Imposta_dati_usura_calcolo_banca_rettifica_banca_interessi(rettifica_interessi, VALUTA_EURO)
        trimestre.Imposta_dati_usura_calcolo_banca_rettifica_banca_CMS(rettifica_CMS, VALUTA_EURO)
        trimestre.spese_intra_calcolo_banca = 0
        trimestre.spese_extra_calcolo_banca = 0
      Next

      'contabilizza i periodi trimestre per trimestre
      For index_trimestre As Integer = 0 To lista_trimestri.Count - 1
        Dim trimestre As dati_trimestre = lista_trimestri(index_trimestre)
        'competenze cartacee della banca (avere - dare): righe posizionali e spese
        Dim saldo_globale_debitori As Long = trimestre.lista_competenze_cartacee(tipo_competenza.tasso_debito).avere - trimestre.lista_competenze_cartacee(tipo_competenza.tasso_debito).dare
        Dim saldo_globale_CMS As Long = trimestre.lista_competenze_cartacee(tipo_competenza.CMS).avere - trimestre.lista_competenze_cartacee(tipo_competenza.CMS).dare
        Dim saldo_globale_spese As Long = 0
        For pp As Integer = 3 To trimestre.lista_competenze_cartacee.Count - 1
          If trimestre.lista_competenze_cartacee(pp).descrizione <> tipo_operazione.rettifica_interessi_banca AndAlso trimestre.lista_competenze_cartacee(pp).descrizione <> tipo_operazione.rettifica_CMS_banca Then
            saldo_globale_spese += trimestre.lista_competenze_cartacee(pp).avere - trimestre.lista_competenze_cartacee(pp).dare
          End If
        Next
        If trimestre.tipo_valuta = tipo_valuta.lira Then
          riga_valori_competenza.Converti_Lira2Euro(saldo_globale_debitori)
          riga_valori_competenza.Converti_Lira2Euro(saldo_globale_CMS)
          riga_valori_competenza.Converti_Lira2Euro(saldo_globale_spese)
        End If

        'debitori, CMS e spese
        allinea_primo_periodo_utile(index_periodo_DebCMSSpese, m_lista_periodi_DebCMSSpese, trimestre)
        If Not forza_trimestre_successivo(m_lista_periodi_DebCMSSpese(index_periodo_DebCMSSpese), lista_trimestri, index_trimestre, trimestri_forzati) Then
          contabilizza_periodo(m_lista_periodi_DebCMSSpese, index_periodo_DebCMSSpese, lista_trimestri, index_trimestre, m_conto.ultima_data_possibile, _
                               True, False, l_credito_imposta, orfani_cred, orfani_deb, orfani_CMS, _
                               l_lista_fidi, saldo_globale_debitori, saldo_globale_CMS, saldo_globale_spese)
        End If

        'creditori
        credito_imposta_precedente = l_credito_imposta
        allinea_primo_periodo_utile(index_periodo_Creditori, m_lista_periodi_Creditori, trimestre)
        If Not forza_trimestre_successivo(m_lista_periodi_Creditori(index_periodo_Creditori), lista_trimestri, index_trimestre, trimestri_forzati) Then
          contabilizza_periodo(m_lista_periodi_Creditori, index_periodo_Creditori, lista_trimestri, index_trimestre, m_conto.ultima_data_possibile, _
                               False, True, l_credito_imposta, orfani_cred, orfani_deb, orfani_CMS, l_lista_fidi)
        End If
        If l_credito_imposta > credito_imposta_precedente AndAlso Not m_silent_mode Then
          MsgBox(stringhe_messaggi.MSG0x3A09_a & trimestre.quarto.ToString & "-" & trimestre.anno.ToString & stringhe_messaggi.MSG0x3A09_b, MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
        End If
      Next

      'i trimestri in lire tengono le competenze calcolate nella propria valuta
      For Each trimestre As dati_trimestre In lista_trimestri
        If trimestre.tipo_valuta = tipo_valuta.lira Then
          dati_competenze.Converti_Euro2Lira(trimestre.lista_competenze_calcolo_banca)
          If Not IsNothing(trimestre.competenza_globale_DebCMS_calcolo_banca) Then dati_competenze.Converti_Euro2Lira(trimestre.competenza_globale_DebCMS_calcolo_banca)
          If Not IsNothing(trimestre.competenza_globale_Cred_calcolo_banca) Then dati_competenze.Converti_Euro2Lira(trimestre.competenza_globale_Cred_calcolo_banca)
          trimestre.Aggiorna_valuta_dati_usura_calcolo_banca(tipo_valuta.lira)
          riga_valori_competenza.Converti_Euro2Lira(m_competenze_enucleate(trimestre.anno - ANNO_OFFSET, trimestre.quarto - 1))
        End If
      Next

      'movimenti complessivi del calcolo: quelli del conto e quelli enucleanti
      m_movimenti_complessivi = New List(Of riga_movimenti)
      m_movimenti_complessivi.AddRange(m_conto.lista_movimenti)
      m_movimenti_complessivi.AddRange(m_movimenti_enucleanti)
      m_movimenti_complessivi.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

      ' Scalare of each quarter and, on the last pass, of the whole account: the movements booked
      ' by the end are ordered by valuta; those before the accounting start give the opening
      ' balance, those after the end the postponed amount.
      For index_trimestre As Integer = 0 To lista_trimestri.Count
        Dim data_iniziale As Date
        Dim data_finale As Date
        Dim scalare As List(Of riga_scalare) = Nothing
        Dim postergati As Long = 0
        Dim saldo_iniziale As Long = 0
        Dim movimenti As New List(Of riga_movimenti)
        Dim movimenti_periodo As New List(Of riga_movimenti)
        If index_trimestre < lista_trimestri.Count Then
          data_iniziale = dati_trimestre.data_inizio_contabile(lista_trimestri(index_trimestre).anno, lista_trimestri(index_trimestre).quarto)
          data_finale = dati_trimestre.data_fine_solare(lista_trimestri(index_trimestre).anno, lista_trimestri(index_trimestre).quarto)
        Else
          data_iniziale = dati_trimestre.data_inizio_contabile(lista_trimestri(0).anno, lista_trimestri(0).quarto)
          data_finale = dati_trimestre.data_fine_solare(lista_trimestri(index_trimestre - 1).anno, lista_trimestri(index_trimestre - 1).quarto)
        End If
        If Date.Compare(data_finale, m_conto.ultima_data_possibile) > 0 Then data_finale = m_conto.ultima_data_possibile

        comparatore.data_confronto = data_finale
        movimenti.AddRange(m_movimenti_complessivi.GetRange(0, m_movimenti_complessivi.FindLastIndex(AddressOf comparatore.OperazioneMovimentiNonSuccessiva) + 1))
        movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
        For Each movimento As riga_movimenti In movimenti
          If Date.Compare(movimento.valuta, data_iniziale) < 0 Then
            saldo_iniziale += movimento.avere - movimento.dare + movimento.rettifica_banca
          ElseIf Date.Compare(movimento.valuta, data_finale) <= 0 Then
            movimenti_periodo.Add(movimento)
          End If
        Next
        Crea_scalare_periodo(scalare, movimenti_periodo, saldo_iniziale, data_iniziale, data_finale)
        dati_trimestre.Inserisci_riprese_trimestrali(scalare, data_finale)
        dati_trimestre.Finalizza_conto(movimenti, scalare, postergati, data_finale, 1)

        If index_trimestre < lista_trimestri.Count Then
          m_scalare_trimestre(lista_trimestri(index_trimestre).anno - ANNO_OFFSET, lista_trimestri(index_trimestre).quarto - 1) = scalare
          m_postergati_trimestre(lista_trimestri(index_trimestre).anno - ANNO_OFFSET, lista_trimestri(index_trimestre).quarto - 1) = postergati
          m_saldo_finale_trimestre(lista_trimestri(index_trimestre).anno - ANNO_OFFSET, lista_trimestri(index_trimestre).quarto - 1) = scalare(scalare.Count - 1).saldi
        Else
          m_scalare_complessivo = scalare
          m_postergati_complessivi = postergati
        End If
      Next

      'avvisi
      If Not m_silent_mode Then
        If trimestri_forzati Then MsgBox(stringhe_messaggi.MSG0x3A06, MsgBoxStyle.Information, stringhe_messaggi.MSG0x0000)
        If orfani_deb Or orfani_cred Then MsgBox(stringhe_messaggi.MSG0x3A0A, MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
        If orfani_CMS Then MsgBox(stringhe_messaggi.MSG0x3A0B, MsgBoxStyle.Exclamation, stringhe_messaggi.MSG0x0000)
      End If

      m_credito_imposta = l_credito_imposta
      m_fidi_calcolati = m_calcola_extra
      m_calcolato_enucleato = l_enucleato
      m_calcolato = True
      Return True
    Catch exc_overflow As System.OverflowException
      If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A04, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
    Catch exc As Exception
      If Not m_silent_mode Then MsgBox(stringhe_messaggi.MSG0x3A05, MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
    End Try
    m_calcolato = False
    Return False
  End Function
End Class
