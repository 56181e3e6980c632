''' <summary>
''' Classe che raccoglie tutti i dati relativi ad un conto. Implementa l'interfaccia IDisposable.
''' </summary>
''' <remarks></remarks>
Partial Public Class dati_conto
    Implements IDisposable
#Region "Variabili private"
    ''' <summary>
    ''' Set by Dispose(Boolean). Every method that begins with the disposed check throws
    ''' ObjectDisposedException once this is True. The flush helpers have that check too, so Dispose
    ''' has to call them before it sets this flag.
    ''' </summary>
    Protected disposed As Boolean = False
    Private m_nome As String
    Private m_data_creazione As Date
    ''' <summary>
    ''' Built by genera_ID from the creation time in New, and replaced by the hexadecimal value that
    ''' Load reads. IDstringa turns it back into the same hexadecimal text for Save and for the
    ''' header of the association log.
    ''' </summary>
    Private m_ID As ULong
    Private m_nota As String
    ''' <summary>
    ''' Quarter slots indexed as (year - ANNO_OFFSET, quarter - 1): 201 year rows (0..200) by 4
    ''' columns (0..3). Public methods take quarters as 1..4 and subtract one. The account owns
    ''' these instances. new_trimestre and Load dispose an instance they replace, dispose_trimestre
    ''' disposes and empties its slot, and Dispose disposes every one left.
    ''' </summary>
    Private m_lista_trimestri(200, 3) As dati_trimestre
    ''' <summary>
    ''' Account-wide scalare in euro. Each row's saldi is the running balance up to its valuta, not
    ''' the change on that date. Inserting a row therefore means adding its difference to every
    ''' later row, as inserisci_riga_scalare does. AggiornaConto rebuilds it from scratch.
    ''' </summary>
    Private m_lista_scalare As List(Of riga_scalare)
    ''' <summary>
    ''' All account movements in euro, cloned from movimenti quarters or generated from scalare
    ''' rows. AggiornaConto and Associa_competenze keep it sorted by valuta while they search it by
    ''' date. Both re-sort it by data operazione and valuta before they finish.
    ''' </summary>
    Private m_lista_movimenti As List(Of riga_movimenti)
    ''' <summary>
    ''' The debit-rate, credit-rate and CMS lists below are filled by
    ''' aggiungi_liste_costi_competenze, one quarter at a time in processing order. Rows from lire
    ''' quarters are converted to euro right after they are appended.
    ''' </summary>
    Private m_lista_tassi_debito As List(Of riga_condizioni_competenza)
    Private m_lista_tassi_credito As List(Of riga_condizioni_competenza)
    Private m_lista_CMS As List(Of riga_condizioni_competenza)
    ''' <summary>
    ''' Paper competences of every processed quarter, appended in quarter order and converted to
    ''' euro like the cost lists. Associa_competenze reads each quarter's own list, not this one.
    ''' </summary>
    Private m_lista_competenze_cartacee As List(Of riga_movimenti)
    ''' <summary>
    ''' Reset to 0 by Flush_lista_scalare. After a successful AggiornaConto it holds what
    ''' dati_trimestre.Finalizza_conto leaves in the variable passed to it. The closing question in
    ''' AggiornaConto asks for the extra confirmation only when it is not 0.
    ''' </summary>
    Private m_postergati_scalare As Long
    ''' <summary>
    ''' Real year (not an array index) of the last quarter processed by AggiornaConto. The next
    ''' field holds that quarter as 1..4. Both are 0 until an update runs. IsConsistente,
    ''' lista_trimestri_consistenti and NecessitaAggiornamento stop or start their walks at this
    ''' quarter.
    ''' </summary>
    Private m_anno_ultimo_aggiornamento As Integer
    Private m_quarto_ultimo_aggiornamento As Byte
    ''' <summary>
    ''' True only after AggiornaConto reaches its end without error. While it is False,
    ''' IsConsistente returns False and nothing else is checked. ForzaNonAggiornato, the loaders and
    ''' the start of every AggiornaConto clear it.
    ''' </summary>
    Private m_esito_ultimo_aggiornamento As Boolean
    ''' <summary>
    ''' Set by Associa_competenze only after a run without errors. Together with that method's
    ''' Static option flag, it lets a repeated call with the same option return at once.
    ''' AggiornaConto and the three loaders clear it.
    ''' </summary>
    Private m_competenze_associate As Boolean
    ''' <summary>
    ''' Associa_competenze sets this before it starts writing rettifica_ricalcolo values. If the
    ''' next call finds it True, it first rebuilds the account with AggiornaConto, which discards
    ''' the earlier association and clears this flag again.
    ''' </summary>
    Private m_rettifiche_modificate As Boolean
    ''' <summary>
    ''' Parallel to m_lista_trimestri. AggiornaConto clears it and then stores each processed
    ''' quarter's own IsConsistente in its cell. Cells of empty or missing quarters stay False, and
    ''' IsConsistente expects exactly that.
    ''' </summary>
    Private m_lista_trimestri_consistenti(200, 3) As Boolean
    ''' <summary>
    ''' Recomputed at the end of AggiornaConto as the sum of avere - dare over m_lista_movimenti,
    ''' after Finalizza_conto has run. Flush_lista_movimenti resets it to 0.
    ''' </summary>
    Private m_saldo_finale_movimenti As Long 'saldo finale derivante dall'algebra dei movimenti raccolti nel conto
    'variabili private per istanziare dei binding sources
    Private m_scalare_bindingList As MyBindingList(Of riga_scalare)
    ''' <summary>
    ''' Like the scalare binding list above, each of these stays Nothing until its Get...BindingList
    ''' method is called. Every such call flushes the previous instance and builds a new one from
    ''' the matching account list.
    ''' </summary>
    Private m_movimenti_bindingList As MyBindingList(Of riga_movimenti)
    Private m_tassi_debito_bindingList As MyBindingList(Of riga_condizioni_competenza)
    Private m_tassi_credito_bindingList As MyBindingList(Of riga_condizioni_competenza)
    Private m_CMS_bindingList As MyBindingList(Of riga_condizioni_competenza)
    Private m_competenze_cartacee_bindingList As MyBindingList(Of riga_movimenti)
    ''' <summary>
    ''' Set at the end of a successful AggiornaConto. If the account is declared closed, it holds
    ''' the valuta of the last scalare row; otherwise it holds the solar end date of the last
    ''' processed quarter.
    ''' </summary>
    Private m_ultima_data_possibile As DateTime
    ''' <summary>
    ''' True only when the user confirms in AggiornaConto that the account closed. Silent updates
    ''' always leave it False.
    ''' </summary>
    Private m_conto_completo As Boolean
    Private m_aggiungi_scalare As Boolean
    Private m_ultimo_scal As DateTime
#End Region
#Region "Proprieta'"
    Public Property nome() As String
        Get
            Return m_nome
        End Get
        Set(ByVal value As String)
            m_nome = value
        End Set
    End Property
    Public ReadOnly Property data_creazione() As Date
        Get
            Return m_data_creazione
        End Get
    End Property
    Public ReadOnly Property IDstringa() As String
        Get
            ' The same hexadecimal text that Save writes. Load parses it back with
            ' NumberStyles.HexNumber, so the ID survives a save and reload unchanged.
            Return Hex(m_ID)
        End Get
    End Property
    Public ReadOnly Property IDcode() As ULong
        Get
            Return m_ID
        End Get
    End Property
    Public Property nota() As String
        Get
            Return m_nota
        End Get
        Set(ByVal value As String)
            m_nota = value
        End Set
    End Property
    Public ReadOnly Property postergati_scalare() As Long
        Get
            Return m_postergati_scalare
        End Get
    End Property
    ''' <summary>
    ''' Returns the account's own list object, not a copy. Changes made by a caller land directly in
    ''' the data that Associa_competenze and the binding-list builders read.
    ''' </summary>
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
    ''' <summary>
    ''' Default property, so an instance can be indexed as conto(anno, quarto). It keeps the
    ''' consistent quarters from (lanno, lquarto) onward. For example, lanno 2010 and lquarto 3 keep
    ''' 2010 Q3, 2010 Q4 and every quarter of later years. It returns Nothing, not an empty list,
    ''' when the account is not consistent or no quarter qualifies.
    ''' </summary>
    Default Public ReadOnly Property lista_trimestri_consistenti_usura(ByVal lanno As Integer, ByVal lquarto As Byte) As List(Of dati_trimestre)
        Get
            Dim trimestre As dati_trimestre
            Dim plista As List(Of dati_trimestre)
            If Me.IsConsistente = False Then
                plista = Nothing
            Else
                plista = New List(Of dati_trimestre)
                ' Each access to lista_trimestri_consistenti walks the flag array again and
                ' returns a newly built list, so this loop works on its own snapshot.
                For Each trimestre In Me.lista_trimestri_consistenti
                    ' `And` here evaluates both comparisons, which is harmless since neither has
                    ' side effects. Quarters are compared as 1..4 against dati_trimestre.quarto.
                    If trimestre.anno > lanno OrElse (trimestre.anno = lanno And
                                                                 trimestre.quarto >= lquarto) Then
                        plista.Add(trimestre)
                    End If
                Next
                If plista.Count = 0 Then plista = Nothing
            End If
            Return plista
        End Get
    End Property
    ''' <summary>
    ''' Walks the slots in time order from the first array cell up to the last updated quarter. It
    ''' collects the instances whose consistency flag AggiornaConto set. Slots never flagged are
    ''' skipped, so gaps in time produce no entries.
    ''' </summary>
    Public ReadOnly Property lista_trimestri_consistenti() As List(Of dati_trimestre)
        Get
            Dim ianno As Integer = 0
            Dim iquarto As Integer = 0
            Dim plista As List(Of dati_trimestre)
            If Me.IsConsistente = False Then
                plista = Nothing
            Else
                plista = New List(Of dati_trimestre)
                Do
                    If m_lista_trimestri_consistenti(ianno, iquarto) Then
                        plista.Add(m_lista_trimestri(ianno, iquarto))
                    End If
                    ' The stop test comes after the add, so the last updated quarter itself is
                    ' included. The indices are turned back into a real year with ANNO_OFFSET and
                    ' into a 1..4 quarter with +1 before comparing.
                    If ianno + ANNO_OFFSET = m_anno_ultimo_aggiornamento And iquarto + 1 = m_quarto_ultimo_aggiornamento Then Exit Do
                    ' Quarter index 3 wraps to 0 and the year index advances, giving chronological
                    ' order: (5,3) is followed by (6,0).
                    If iquarto = 3 Then
                        ianno += 1
                        iquarto = 0
                    Else
                        iquarto += 1
                    End If
                Loop
                If plista.Count = 0 Then plista = Nothing
            End If
            Return plista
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
    Public ReadOnly Property anno_ultimo_aggiornamento() As Integer
        Get
            Return m_anno_ultimo_aggiornamento
        End Get
    End Property
    Public ReadOnly Property quarto_ultimo_aggiornamento() As Byte
        Get
            Return m_quarto_ultimo_aggiornamento
        End Get
    End Property
    Public ReadOnly Property saldo_finale_movimenti() As Long
        Get
            Return m_saldo_finale_movimenti
        End Get
    End Property
#End Region
#Region "Metodi pubblici"
    ''' <summary>
    ''' Controlla se allo stato attuale sia necessario o meno aggiornare il conto storico.
    ''' </summary>
    ''' <returns>Ritorna True se occorre aggiornare il conto storico, False se <b>non</b> occorre aggiornare.</returns>
    ''' <remarks></remarks>
    Public Function NecessitaAggiornamento() As Boolean
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.NecessitaAggiornamento(): This object has been disposed.")
        End If
        ' An account that is not consistent always needs an update, so no scan of later quarters
        ' is done.
        If Me.IsConsistente = False Then Return True
        Dim ianno, iquarto As Integer
        Dim proceed As Boolean = True
        ' Starts from the last updated slot. The counter is advanced at the top of the loop, so
        ' the first slot examined is the following quarter. For example, last update in quarter 4
        ' of year index 5 means (6,0) is checked first.
        ianno = m_anno_ultimo_aggiornamento - ANNO_OFFSET
        iquarto = m_quarto_ultimo_aggiornamento - 1
        Do While proceed
            'aggiorno i contatori
            If iquarto = 3 Then
                ianno += 1
                iquarto = 0
            Else
                iquarto += 1
            End If
            'verifico di non uscire dalla lista dei trimestri
            If ianno > 200 Then Exit Do
            ' Only allocated quarters with data count. Allocated but empty quarters after the last
            ' update do not require an update.
            If IsNothing(m_lista_trimestri(ianno, iquarto)) = False AndAlso m_lista_trimestri(ianno, iquarto).IsEmpty = False Then
                'ho raccolto dati posteriormente all'ultimo aggiornamento e quindi devo aggiornare
                proceed = False
            End If
        Loop
        Return Not proceed
    End Function
    ''' <summary>
    ''' Forza l'invalidazione dello stato di consistenza del conto (disabilita totali avanzati, scalare e movimenti e impedisce la costruzione del resoconto)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ForzaNonAggiornato()
        ' With this False, IsConsistente returns False. As a result, NecessitaAggiornamento
        ' answers True, lista_trimestri_consistenti returns Nothing and Associa_competenze refuses
        ' to run until AggiornaConto succeeds again.
        m_esito_ultimo_aggiornamento = False
    End Sub
    ''' <summary>
    ''' Controlla se lo stato attuale dei calcoli è consistente ovvero se tutti i trimestri fino all'ultimo aggiornato sono consistenti.
    ''' Se lo stato è non aggiornato occorre invocare il metodo Me.AggiornaConto() sull'istanza corrente della classe.
    ''' </summary>
    ''' <returns>Ritorna True se tutti i calcoli fino all'ultimo trimestre aggiornato sono consistenti.</returns>
    ''' <remarks></remarks>
    Public Function IsConsistente() As Boolean
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.IsConsistente(): This object has been disposed.")
        End If
        ' Despite its name, incosistente holds "consistent so far". It starts True, is recomputed
        ' for each slot, and ends the loop as soon as it becomes False.
        Dim incosistente As Boolean
        Dim ianno, iquarto As Integer
        incosistente = True
        ianno = 0
        iquarto = 0
        ' Without a completed update nothing else is checked. This is how ForzaNonAggiornato and
        ' the loaders invalidate the account.
        If m_esito_ultimo_aggiornamento = False Then Return False
        Do While incosistente
            ' A missing slot is acceptable only if its flag is False. A quarter that was flagged
            ' at update time and then disposed makes the account inconsistent.
            If IsNothing(m_lista_trimestri(ianno, iquarto)) Then
                incosistente = Not m_lista_trimestri_consistenti(ianno, iquarto)
            ElseIf m_lista_trimestri(ianno, iquarto).IsEmpty Then
                incosistente = Not m_lista_trimestri_consistenti(ianno, iquarto)
            Else
                ' A quarter with data needs both the flag from the last update and its own current
                ' IsConsistente. Data added to a quarter that was empty at update time (flag
                ' False) fails here.
                incosistente = (m_lista_trimestri_consistenti(ianno, iquarto) And m_lista_trimestri(ianno, iquarto).IsConsistente)
            End If
            ' Ends at the first failure or right after the last updated quarter. Quarters after it
            ' are not examined here; NecessitaAggiornamento looks at those.
            If incosistente = False Or (ianno + ANNO_OFFSET = m_anno_ultimo_aggiornamento And iquarto + 1 = m_quarto_ultimo_aggiornamento) Then Exit Do
            If iquarto = 3 Then
                ianno += 1
                iquarto = 0
            Else
                iquarto += 1
            End If
        Loop
        Return incosistente
    End Function
    Public ReadOnly Property ultima_data_possibile() As DateTime
        Get
            Return m_ultima_data_possibile
        End Get
    End Property
    Public ReadOnly Property conto_completo() As Boolean
        Get
            Return m_conto_completo
        End Get
    End Property
    Public ReadOnly Property aggiungi_scalare() As Boolean
        Get
            Return m_aggiungi_scalare
        End Get
    End Property
    Public ReadOnly Property ultimo_scalare() As Date
        Get
            Return m_ultimo_scal
        End Get
    End Property
#End Region
#Region "dispose"
    ''' <summary>
    ''' Punto centrale per il rilascio delle risorse, invocato da Dispose.
    ''' </summary>
    ''' <param name="disposing">True se invocato da Dispose.</param>
    ''' <remarks>
    ''' Garantisce che il rilascio non venga eseguito piu' di una volta.
    ''' </remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Dim dtrimestre As dati_trimestre
        ' The guard makes a second Dispose a no-op for the cleanup, and keeps the flush helpers
        ' from throwing.
        If Not Me.disposed Then
            ' Managed lists and the owned quarter instances are released only on the Dispose()
            ' path. The flush calls must come before disposed is set, because each of them throws
            ' once the flag is True.
            If disposing Then
                'loop sulle liste generiche e sulle binding list corrispondenti'
                Flush_lista_scalare()
                m_lista_scalare = Nothing
                Flush_lista_movimenti()
                m_lista_movimenti = Nothing
                Flush_liste_costi()
                m_lista_tassi_debito = Nothing
                m_lista_tassi_credito = Nothing
                m_lista_CMS = Nothing
                Flush_lista_competenze_cartacee()
                m_lista_competenze_cartacee = Nothing
                ' Only non-Nothing slots are disposed. The array itself is not cleared, so the
                ' slots still reference the disposed quarters.
                For Each dtrimestre In m_lista_trimestri
                    If IsNothing(dtrimestre) = False Then dtrimestre.Dispose()
                Next
                'Flush delle liste dei binding sources'
                FlushScalareBindingList()
                FlushMovimentiBindingList()
                FlushCostiBindingLists()
                FlushCompetenzeCartaceeBindingList()

            End If
        End If
        ' Set last, after the cleanup has used the methods that check it.
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' Dispose del conto. Rilascia le risorse allocate.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Dispose(True)
        ' Dispose has already done the cleanup, so the finalizer call is suppressed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
#Region "Metodi privati e costruttore"
    ''' <summary>
    ''' Costruttore della classe
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' A new account has a fixed default name, an empty note, empty lists, no update recorded
        ' (year and quarter 0) and all association flags False.
        m_nome = "<non assegnato>"
        m_data_creazione = DateTime.Now
        ' The ID is derived from the creation timestamp plus random bits. Load later overwrites it
        ' with the stored one.
        m_ID = Me.genera_ID(m_data_creazione)
        m_nota = ""
        m_lista_scalare = New List(Of riga_scalare)
        ' Initial capacities only reserve space; every list still grows past these sizes when
        ' needed. Flush keeps the list objects, so the reserved capacity stays for later rebuilds.
        m_lista_scalare.Capacity = 3600
        m_lista_movimenti = New List(Of riga_movimenti)
        m_lista_movimenti.Capacity = 8000
        m_lista_tassi_debito = New List(Of riga_condizioni_competenza)
        m_lista_tassi_debito.Capacity = 120
        m_lista_tassi_credito = New List(Of riga_condizioni_competenza)
        m_lista_tassi_credito.Capacity = 120
        m_lista_CMS = New List(Of riga_condizioni_competenza)
        m_lista_CMS.Capacity = 120
        m_lista_competenze_cartacee = New List(Of riga_movimenti)
        m_lista_competenze_cartacee.Capacity = 120
        m_saldo_finale_movimenti = 0
        m_postergati_scalare = 0
        m_anno_ultimo_aggiornamento = 0
        m_quarto_ultimo_aggiornamento = 0
        m_esito_ultimo_aggiornamento = False
        m_competenze_associate = False
        m_rettifiche_modificate = False
        ' binding lists
        m_scalare_bindingList = Nothing
        m_movimenti_bindingList = Nothing
        m_tassi_debito_bindingList = Nothing
        m_tassi_credito_bindingList = Nothing
        m_CMS_bindingList = Nothing
        m_competenze_cartacee_bindingList = Nothing
    End Sub
    ''' <summary>
    ''' Metodo della classe utilizzato per generare un ID ragionevolmente unico per il conto
    ''' </summary>
    ''' <param name="l_date">data attuale</param>
    ''' <returns>ritorna l'ID come unsigned long</returns>
    ''' <remarks></remarks>
    Private Function genera_ID(ByVal l_date As Date) As ULong
        ' Packs the seconds elapsed since 1900-01-01 together with random bits into one number.
        ' The low half of the seconds goes in the lowest bits, a few random bits sit above them,
        ' and the high half of the seconds sits on top.
        Dim N1, N2, N3 As Long
        Dim Alfa As Byte()
        Dim fine_giorni As Date
        Dim iorig, nbit, meta_bit As Integer
        ' A new Random is created per call, and only one random byte is drawn from it into Alfa.
        Dim rgen As New Random
        Alfa = New Byte(0) {}
        Dim risultato As Long
        Dim inizio_giorni As New Date(1900, 1, 1)
        fine_giorni = New Date(2100, 1, 1)
        rgen.NextBytes(Alfa)
        'calcolo il numero di bit da generare'
        nbit = CInt(Fix(Math.Log((fine_giorni.Ticks - inizio_giorni.Ticks) / 10000000.0, 2)) + 1)
        ' Half the bit count, truncated: 33 gives meta_bit = 16, the width of the low part.
        meta_bit = CInt(Fix(nbit / 2))
        ' Whole seconds from 1900-01-01 to the creation time.
        N1 = CLng(Fix((l_date.Ticks - inizio_giorni.Ticks) / 10000000.0))
        ' N2 keeps the high part (seconds shifted right by 16). DivRem then leaves the low 16 bits
        ' in N3. For example, 3,000,000,000 seconds gives N2 = 45,776 and N3 = 3,000,000,000 -
        ' 45,776 × 65,536 = 24,064.
        N2 = N1 >> meta_bit
        Math.DivRem(N1, CInt(2 ^ meta_bit), N3)
        ' IEEERemainder(33, 4) is 1, so iorig = 7 random bits are used. A bit count that is a
        ' multiple of 4 would keep all 8 bits of the byte.
        If Math.IEEERemainder(nbit, 4) <> 0 Then
            iorig = 8 - CInt(Math.IEEERemainder(nbit, 4))
        Else
            iorig = 8
        End If
        ' Shifting the random byte right by 8 - iorig keeps its top iorig bits. With iorig 7, that
        ' is Alfa(0) >> 1, a value from 0 to 127.
        N1 = Alfa(0) >> (8 - iorig)
        ' Layout: bits 0-15 hold N3, bits 16 up to 16 + iorig - 1 hold the random value, and the
        ' high part N2 starts at bit 16 + iorig. Example: 24,064 + 65,536 × r + 8,388,608 × 45,776
        ' for a random r from 0 to 127.
        risultato = CLng(N3 + 2 ^ meta_bit * N1 + 2 ^ (iorig + meta_bit) * N2)
        Return CULng(risultato)
    End Function
    ''' <summary>
    ''' Elimina dalla memoria, rilasciando le risorse di sistema associate, il trimestre specificato (numero del TRIMESTRE SOLARE, cfr. classe dati_trimestre, enum stagioni), 
    ''' se caricato
    ''' </summary>
    ''' <param name="lanno">Anno del trimestre da eliminare</param>
    ''' <param name="lquarto">Trimestre solare dell'anno specificato da eliminare (specificare 1, 2, 3 o 4)</param>
    ''' <remarks></remarks>
    Public Sub dispose_trimestre(ByVal lanno As Integer, ByVal lquarto As Byte)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.dispose_trimestre(): This object has been disposed.")
        End If
        ' Quarter 1..4 and real year are turned into array indices. Nothing happens if the slot is
        ' empty. Values outside the array range throw IndexOutOfRangeException from the array
        ' access.
        If IsNothing(m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1)) = False Then
            m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1).Dispose()
            ' Emptying the slot makes get_trimestre return Nothing, and IsConsistente treats the
            ' quarter as missing.
            m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1) = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Ritorna l'istanza della classe dati_trimestre relativa al trimestre passato in input. Se il trimestre richiesto non e' allocato, ritorna Nothing.
    ''' </summary>
    ''' <param name="lanno">Anno del trimestre solare richiesto</param>
    ''' <param name="lquarto">Trimestre solare dell'anno specificato richiesto (specificare 1, 2, 3 o 4)</param>
    ''' <returns>L'istanza della classe dati_trimestre corrispondente, se allocata in memoria, altrimenti ritorna Nothing</returns>
    ''' <remarks></remarks>
    Public Function get_trimestre(ByVal lanno As Integer, ByVal lquarto As Byte) As dati_trimestre
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.get_trimestre(): This object has been disposed.")
        End If
        ' Returns the account-owned instance itself, or Nothing for an empty slot. The account may
        ' dispose it later on replacement or on Dispose.
        Return m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1)
    End Function
    ''' <summary>
    ''' Ritornano le istanze di tutti i trimestri allocati in memoria per il conto corrente.
    ''' </summary>
    ''' <returns>Ritorna una lista vuota se nessun trimestre e' allocato per il conto corrente.</returns>
    ''' <remarks></remarks>
    Public Function get_trimestri_allocati() As List(Of dati_trimestre)
        Dim ptr_trimestre As dati_trimestre
        Dim ptr_output_list As List(Of dati_trimestre)
        ptr_output_list = New List(Of dati_trimestre)
        ' For Each over a two-dimensional array visits elements with the last index varying
        ' fastest. The result is therefore chronological: year by year, quarters 1 to 4.
        ' Aggiorna_saldi_iniziali relies on element 0 being the earliest allocated quarter.
        For Each ptr_trimestre In m_lista_trimestri
            If IsNothing(ptr_trimestre) = False Then
                ptr_output_list.Add(ptr_trimestre)
            End If
        Next
        Return ptr_output_list
    End Function
    ''' <summary>
    ''' Crea ed alloca una nuova istanza della classe dati_trimestre per il conto corrente, relativa al trimestre solare (stagione) ed anno specificati.
    ''' </summary>
    ''' <param name="lanno">Anno del trimestre solare richiesto</param>
    ''' <param name="lquarto">Stagione solare dell'anno specificato richiesto (specificare 1, 2, 3 o 4)</param>
    ''' <returns>Ritorna un'istanza della classe dati_trimestre con tutte le proprieta' inizializzate ai valori di default</returns>
    ''' <remarks></remarks>
    Public Function new_trimestre(ByVal lanno As Integer, ByVal lquarto As Byte) As dati_trimestre
        Return new_trimestre(lanno, lquarto, Nothing)
    End Function
    ''' <summary>
    ''' Overload, identico alla versione senza la variabile default_trimestre, tranne per il fatto che si puo' specificare un'istanza della classe da 
    ''' utilizzare come riferimento in sede di inizializzazione della nuova istanza.
    ''' </summary>
    ''' <param name="lanno"></param>
    ''' <param name="lquarto"></param>
    ''' <param name="default_trimestre">Istanza di riferimento della classe, ottenuta invocando il metodo get_trimestre di un altro conto, ad es.</param>
    ''' <returns>Ritorna un'istanza della classe dati_trimestre con tutte le proprieta' inizializzate ai valori della variabile di default specificata in ingresso, se 
    ''' diversa da nothing (cfr. metodo get_trimestre)</returns>
    ''' <remarks></remarks>
    Public Function new_trimestre(ByVal lanno As Integer, ByVal lquarto As Byte, ByVal default_trimestre As dati_trimestre) As dati_trimestre
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.new_trimestre(): This object has been disposed.")
        End If
        ' Any instance already in the slot is disposed before being replaced. References to it
        ' held elsewhere, for example one got from get_trimestre, then point to a disposed object.
        If IsNothing(m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1)) = False Then
            m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1).Dispose()
        End If
        ' default_trimestre is passed to the dati_trimestre constructor as the source of initial
        ' values. The overload without it passes Nothing.
        m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1) = New dati_trimestre(lanno, lquarto, default_trimestre)
        Return m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1)
    End Function
    ''' <summary>
    ''' Ritorna l'aliquota fiscale del trimestre richiesto.
    ''' </summary>
    ''' <param name="lanno">Anno del trimestre solare richiesto</param>
    ''' <param name="lquarto">Stagione solare dell'anno specificato richiesto (specificare 1,2,3 oppure 4)</param>
    ''' <returns>Ritorna il valore dell'aliquota fiscale del trimestre richiesto</returns>
    ''' <remarks></remarks>
    Public Function get_aliquota_fiscale_trimestre(ByVal lanno As Integer, ByVal lquarto As Byte) As Double
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.get_aliquota_fiscale_trimestre(): This object has been disposed.")
        End If
        ' An allocated quarter answers with its own aliquota_fiscale, which may have been edited.
        If IsNothing(m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1)) = False Then
            Return m_lista_trimestri(lanno - ANNO_OFFSET, lquarto - 1).aliquota_fiscale
        Else
            Dim ptr_temp As dati_trimestre
            Dim ptr_val As Double
            ' For an empty slot, a temporary quarter is built only to read the aliquota its
            ' constructor assigns for that year and quarter. It is disposed at once and never
            ' stored in the array.
            ptr_temp = New dati_trimestre(lanno, lquarto)
            ptr_val = ptr_temp.aliquota_fiscale
            ptr_temp.Dispose()
            ptr_temp = Nothing
            Return ptr_val
        End If
    End Function
    ''' <summary>
    ''' Si occupa di fare la flush delle liste generiche facenti parte dell'oggetto. E' necessaria la flush delle liste quando
    ''' l'utente decide di abilitare l'inserimento manuale del conto dopo che e' stato eseguito il calcolo (parziale o completo).
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Flush_lista_scalare()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.Flush_lista_scalare(): This object has been disposed.")
        End If
        Dim ptr_riga As riga_scalare
        ' Only non-empty lists are cleared. A list that is Nothing, which happens after Dispose,
        ' is skipped without error.
        If IsNothing(m_lista_scalare) = False AndAlso m_lista_scalare.Count > 0 Then
            For Each ptr_riga In m_lista_scalare
                ptr_riga = Nothing
            Next
            ' Clear keeps the same list object. The reference returned by lista_scalare stays
            ' valid and simply becomes empty.
            m_lista_scalare.Clear()
        End If
        ' The postergati total belongs to the scalare, so it is reset together with it even when
        ' the list was already empty.
        m_postergati_scalare = 0
    End Sub
    Private Sub Flush_lista_movimenti()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.Flush_lista_movimenti(): This object has been disposed.")
        End If
        Dim ptr_riga As riga_movimenti
        If IsNothing(m_lista_movimenti) = False AndAlso m_lista_movimenti.Count > 0 Then
            For Each ptr_riga In m_lista_movimenti
                ptr_riga = Nothing
            Next
            m_lista_movimenti.Clear()
        End If
        ' The final balance is derived from the movements and is reset with them. AggiornaConto
        ' recomputes it after a successful rebuild.
        m_saldo_finale_movimenti = 0
    End Sub
    ''' <summary>
    ''' Clears the debit-rate, credit-rate and CMS lists. Unlike the scalare and movement flushes,
    ''' there is no derived total to reset.
    ''' </summary>
    Private Sub Flush_liste_costi()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.Flush_liste_costi(): This object has been disposed.")
        End If
        Dim ptr_tasso_debito As riga_condizioni_competenza
        Dim ptr_tasso_credito As riga_condizioni_competenza
        Dim ptr_CMS As riga_condizioni_competenza
        If IsNothing(m_lista_tassi_debito) = False AndAlso m_lista_tassi_debito.Count > 0 Then
            For Each ptr_tasso_debito In m_lista_tassi_debito
                ptr_tasso_debito = Nothing
            Next
            m_lista_tassi_debito.Clear()
        End If
        If IsNothing(m_lista_tassi_credito) = False AndAlso m_lista_tassi_credito.Count > 0 Then
            For Each ptr_tasso_credito In m_lista_tassi_credito
                ptr_tasso_credito = Nothing
            Next
            m_lista_tassi_credito.Clear()
        End If
        If IsNothing(m_lista_CMS) = False AndAlso m_lista_CMS.Count > 0 Then
            For Each ptr_CMS In m_lista_CMS
                ptr_CMS = Nothing
            Next
            m_lista_CMS.Clear()
        End If
    End Sub
    Private Sub Flush_lista_competenze_cartacee()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.Flush_lista_competenze_cartacee(): This object has been disposed.")
        End If
        Dim ptr_comp As riga_movimenti
        If IsNothing(m_lista_competenze_cartacee) = False AndAlso m_lista_competenze_cartacee.Count > 0 Then
            For Each ptr_comp In m_lista_competenze_cartacee
                ptr_comp = Nothing
            Next
            m_lista_competenze_cartacee.Clear()
        End If
    End Sub
    Public Sub FlushScalareBindingList()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.FlushScalareBindingList(): This object has been disposed.")
        End If
        Dim ptr_riga As riga_scalare
        ' The instance cleared here is the same one GetScalareBindingList handed out earlier.
        ' Anything still bound to it sees it empty before the field is set to Nothing.
        If IsNothing(m_scalare_bindingList) = False AndAlso m_scalare_bindingList.Count > 0 Then
            For Each ptr_riga In m_scalare_bindingList
                ptr_riga = Nothing
            Next
            m_scalare_bindingList.Clear()
        End If
        m_scalare_bindingList = Nothing
    End Sub
    Public Sub FlushMovimentiBindingList()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.FlushMovimentiBindingList(): This object has been disposed.")
        End If
        Dim ptr_riga As riga_movimenti
        If IsNothing(m_movimenti_bindingList) = False AndAlso m_movimenti_bindingList.Count > 0 Then
            For Each ptr_riga In m_movimenti_bindingList
                ptr_riga = Nothing
            Next
            m_movimenti_bindingList.Clear()
        End If
        m_movimenti_bindingList = Nothing
    End Sub
    ''' <summary>
    ''' Passing a single tipo_competenza value clears only that binding list. The default -1 clears
    ''' all three, which is how Dispose, Load and AggiornaConto call it.
    ''' </summary>
    Public Sub FlushCostiBindingLists(Optional ByVal l_tipo_costo As tipo_competenza = -1)
        'sfrutto il fatto che tipo_costo non puo' assumere valore negativo per ipotizzare chiamata generale
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.FlushCostiBindingLists(): This object has been disposed.")
        End If
        Dim ptr_tasso_debito As riga_condizioni_competenza
        Dim ptr_tasso_credito As riga_condizioni_competenza
        Dim ptr_CMS As riga_condizioni_competenza
        ' Each block runs for its own type or for -1. Or instead of OrElse is harmless here, since
        ' both sides are plain comparisons.
        If l_tipo_costo = tipo_competenza.tasso_debito Or l_tipo_costo = -1 Then
            If IsNothing(m_tassi_debito_bindingList) = False AndAlso m_tassi_debito_bindingList.Count > 0 Then
                For Each ptr_tasso_debito In m_tassi_debito_bindingList
                    ptr_tasso_debito = Nothing
                Next
                m_tassi_debito_bindingList.Clear()
            End If
            m_tassi_debito_bindingList = Nothing
        End If
        If l_tipo_costo = tipo_competenza.tasso_credito Or l_tipo_costo = -1 Then
            If IsNothing(m_tassi_credito_bindingList) = False AndAlso m_tassi_credito_bindingList.Count > 0 Then
                For Each ptr_tasso_credito In m_tassi_credito_bindingList
                    ptr_tasso_credito = Nothing
                Next
                m_tassi_credito_bindingList.Clear()
            End If
            m_tassi_credito_bindingList = Nothing
        End If
        If l_tipo_costo = tipo_competenza.CMS Or l_tipo_costo = -1 Then
            If IsNothing(m_CMS_bindingList) = False AndAlso m_CMS_bindingList.Count > 0 Then
                For Each ptr_CMS In m_CMS_bindingList
                    ptr_CMS = Nothing
                Next
                m_CMS_bindingList.Clear()
            End If
            m_CMS_bindingList = Nothing
        End If
    End Sub
    Public Sub FlushCompetenzeCartaceeBindingList()
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.FlushCompetenzeCartaceeBindingList(): This object has been disposed.")
        End If
        Dim ptr_riga As riga_movimenti
        If IsNothing(m_competenze_cartacee_bindingList) = False AndAlso m_competenze_cartacee_bindingList.Count > 0 Then
            For Each ptr_riga In m_competenze_cartacee_bindingList
                ptr_riga = Nothing
            Next
            m_competenze_cartacee_bindingList.Clear()
        End If
        m_competenze_cartacee_bindingList = Nothing
    End Sub
    Public Function GetMovimentiBindingList() As MyBindingList(Of riga_movimenti)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.GetMovimentiBindingList(): This object has been disposed.")
        End If
        Dim loc_ptr_riga As riga_movimenti
        ' The previous binding list is emptied and dropped first, so each call returns a newly
        ' built instance. A list obtained from an earlier call is left empty.
        Me.FlushMovimentiBindingList()
        If IsNothing(m_lista_movimenti) = False Then
            m_movimenti_bindingList = New MyBindingList(Of riga_movimenti)
            For Each loc_ptr_riga In m_lista_movimenti
                ' What is added for each row is the result of its Clone call, not the object from
                ' m_lista_movimenti.
                m_movimenti_bindingList.Add(loc_ptr_riga.Clone)
            Next
        End If
        ' Nothing only when the movement list itself is Nothing.
        Return m_movimenti_bindingList
    End Function
    Public Function GetScalareBindingList() As MyBindingList(Of riga_scalare)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.GetScalareBindingList(): This object has been disposed.")
        End If
        Dim loc_ptr_riga As riga_scalare
        Me.FlushScalareBindingList()
        If IsNothing(m_lista_scalare) = False Then
            m_scalare_bindingList = New MyBindingList(Of riga_scalare)
            For Each loc_ptr_riga In m_lista_scalare
                m_scalare_bindingList.Add(loc_ptr_riga.Clone)
            Next
        End If
        Return m_scalare_bindingList
    End Function
    Public Function GetCostiBindingList(ByVal l_tipo As tipo_competenza) As MyBindingList(Of riga_condizioni_competenza)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.GetCostiBindingList(): This object has been disposed.")
        End If
        Dim loc_ptr_riga_debito As riga_condizioni_competenza
        Dim loc_ptr_riga_credito As riga_condizioni_competenza
        Dim loc_ptr_riga_cms As riga_condizioni_competenza
        ' Only the binding list of the requested type is flushed. With -1, all three are flushed
        ' first and then Case Else throws NotSupportedException.
        Me.FlushCostiBindingLists(l_tipo)
        Select Case l_tipo
            Case tipo_competenza.tasso_debito
                ' Unlike the other getters, this builds the binding list even when the source list
                ' is Nothing, so the caller gets an empty list rather than Nothing.
                m_tassi_debito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
                If IsNothing(m_lista_tassi_debito) = False Then
                    For Each loc_ptr_riga_debito In m_lista_tassi_debito
                        m_tassi_debito_bindingList.Add(loc_ptr_riga_debito.Clone)
                    Next
                End If
                Return m_tassi_debito_bindingList
            Case tipo_competenza.tasso_credito
                m_tassi_credito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
                If IsNothing(m_lista_tassi_credito) = False Then
                    For Each loc_ptr_riga_credito In m_lista_tassi_credito
                        m_tassi_credito_bindingList.Add(loc_ptr_riga_credito.Clone)
                    Next
                End If
                Return m_tassi_credito_bindingList
            Case tipo_competenza.CMS
                m_CMS_bindingList = New MyBindingList(Of riga_condizioni_competenza)
                If IsNothing(m_lista_CMS) = False Then
                    For Each loc_ptr_riga_cms In m_lista_CMS
                        m_CMS_bindingList.Add(loc_ptr_riga_cms.Clone)
                    Next
                End If
                Return m_CMS_bindingList
            Case Else
                Throw New NotSupportedException("dati_conto.GetCostiBindingList(): Unknown cost type.")
        End Select
    End Function
    Public Function GetCompetenzeCartaceeBindingList() As MyBindingList(Of riga_movimenti)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.GetCompetenzeCartaceeBindingList(): This object has been disposed.")
        End If
        Dim loc_ptr_riga As riga_movimenti
        Me.FlushCompetenzeCartaceeBindingList()
        If IsNothing(m_lista_competenze_cartacee) = False Then
            m_competenze_cartacee_bindingList = New MyBindingList(Of riga_movimenti)
            For Each loc_ptr_riga In m_lista_competenze_cartacee
                m_competenze_cartacee_bindingList.Add(loc_ptr_riga.Clone)
            Next
        End If
        Return m_competenze_cartacee_bindingList
    End Function
    ''' <summary>
    ''' Incapsula AggiornaConto() usando gli ultimi parametri massimi
    ''' </summary>
    ''' <remarks></remarks>
    Public Function AggiornaConto(ByVal controlla_licenza As Boolean) As Boolean
        ' Calls the full AggiornaConto with year 2100 and quarter 4 as the upper limit, so every
        ' non-empty quarter up to that point is included. Messages are shown (silent = False).
        Return Me.AggiornaConto(2100, 4, controlla_licenza, False)
    End Function
    ''' <summary>
    ''' Genera stringhe per msg box in base ai flag in input. Non genera alcuna msg box se tutti i flag sono a 0
    ''' oppure se l_silent = True.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub genera_stringa_postergati(ByVal l_msg_type_1 As Integer,
                                          ByVal l_msg_type_2 As Integer,
                                          ByVal l_msg_type_3 As Integer,
                                          ByVal l_msg_type_4 As Integer,
                                          ByVal l_silent As Boolean)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.genera_stringa_postergati(): This object has been disposed.")
        End If
        Dim loc_messaggio As String
        loc_messaggio = ""
        If l_msg_type_1 > 0 Then
            If l_msg_type_1 = 1 Then
                loc_messaggio = loc_messaggio &
    "I movimenti postergati un trimestre, inserito come conto scalare, sono stati considerati con valuta fittizia al primo giorno del trimestre successivo."
            Else
                loc_messaggio = loc_messaggio &
    "I movimenti postergati di " & l_msg_type_1.ToString & " trimestri, inseriti come conto scalare, sono stati considerati con valuta fittizia al primo giorno del trimestre successivo."
            End If
            ' A blank-line separator is appended only when a later paragraph will follow, so the
            ' message never ends with a separator.
            If l_msg_type_2 > 0 Or l_msg_type_3 > 0 Or l_msg_type_4 > 0 Then
                loc_messaggio = loc_messaggio & vbLf & vbCr & vbLf & vbCr
            End If
        End If
        If l_msg_type_2 > 0 Then
            If l_msg_type_2 = 1 Then
                loc_messaggio = loc_messaggio &
    "I movimenti postergati un trimestre, inserito come conto scalare, sono stati ripresi con competenza nel trimestre successivo, sempre inserito come conto scalare. E' consigliabile verificare la consistenza di tali dati, qualora il conto scalare di un trimestre non riprenda necessariamente tutte le valute postergate del trimestre precedente."
            Else
                loc_messaggio = loc_messaggio &
    "I movimenti postergati di " & l_msg_type_2.ToString & " trimestri, inseriti come conto scalare, sono stati ripresi con competenza nel trimestre successivo, sempre inserito come conto scalare. E' consigliabile verificare la consistenza di tali dati, qualora il conto scalare di un trimestre non riprenda necessariamente tutte le valute postergate del trimestre precedente."
            End If
            If l_msg_type_3 > 0 Or l_msg_type_4 > 0 Then
                loc_messaggio = loc_messaggio & vbLf & vbCr & vbLf & vbCr
            End If
        End If
        If l_msg_type_3 > 0 Then
            If l_msg_type_3 = 1 Then
                loc_messaggio = loc_messaggio &
    "I movimenti postergati un trimestre, inserito come conto scalare, sono stati considerati con valuta fittizia al primo giorno del trimestre successivo. E' consigliabile verificare la consistenza di tali dati, in quanto il trimestre successivo, sempre inserito come conto scalare, non riprende necessariamente tutte le valute postergate del trimestre precedente."
            Else
                loc_messaggio = loc_messaggio &
    "I movimenti postergati di " & l_msg_type_3.ToString & " trimestri, inseriti come conto scalare, sono stati considerati con valuta fittizia al primo giorno del trimestre successivo. E' consigliabile verificare la consistenza di tali dati, in quanto il trimestre successivo, sempre inserito come conto scalare, non riprende necessariamente tutte le valute postergate del trimestre precedente."
            End If
            If l_msg_type_4 > 0 Then
                loc_messaggio = loc_messaggio & vbLf & vbCr & vbLf & vbCr
            End If
        End If
        If l_msg_type_4 > 0 Then
            If l_msg_type_4 = 1 Then
                loc_messaggio = loc_messaggio &
    "I movimenti postergati un trimestre, inserito come conto scalare, sono stati depurati da valute ulteriormente successive inserite nei precedenti trimestri."
            Else
                loc_messaggio = loc_messaggio &
    "I movimenti postergati di " & l_msg_type_4.ToString & " trimestri, inseriti come conto scalare, sono stati depurati da valute ulteriormente successive inserite nei precedenti trimestri."
            End If
        End If
        ' All four counters at 0 leave the message empty, and no box is shown. In silent mode the
        ' text is built but discarded.
        If loc_messaggio <> "" And l_silent = False Then
            MsgBox(loc_messaggio, MsgBoxStyle.Information, MSG0x0000)
        End If
    End Sub
    ''' <summary>
    ''' Inserisce una riga nella lista scalare e, se la riga comporta variazioni, un corrispondente movimento nella lista movimenti
    ''' e nella lista locale passata in input.
    ''' 'rettifiche_coincidenti' a zero indica che le rettifiche contenute in 'ptr_scalare' sono in variazione di quelle gia' presenti
    ''' alla stessa valuta, mentre con un valore diverso da zero esse si sommano a quelle gia' presenti.
    ''' </summary>
    ''' <param name="ptr_scalare">Puntatore all'istanza di riga_scalare da inserire in lista</param>
    ''' <param name="loc_lista_movimenti">Lista locale in cui aggiungere i movimenti generati</param>
    ''' <param name="data_default_operazione_scalare">Data operazione da assegnare ai movimenti generati</param>
    ''' <param name="rettifiche_coincidenti">Vale ZERO se le rettifiche del record scalare in input sono in variazione di quelle gia'
    ''' contenute in lista scalare in corrispondenza della stessa valuta, NON ZERO se rappresentano un'aggiunta</param>
    ''' <param name="default_tipo_rimessa">Tipo di rimessa di default del movimento generato</param>
    ''' <param name="offset_posizione">Offset di posizione rispetto al numero d'ordine del movimento in lista</param>
    ''' <remarks></remarks>
    Private Sub inserisci_riga_scalare(ByVal ptr_scalare As riga_scalare,
                                       ByRef loc_lista_movimenti As List(Of riga_movimenti),
                                       ByVal data_default_operazione_scalare As Date,
                                       ByVal rettifiche_coincidenti As Byte,
                                       ByVal default_tipo_rimessa As tipo_rimessa,
                                       ByRef offset_posizione As Integer)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.inserisci_riga_scalare(): This object has been disposed.")
        End If
        Dim importo_avere, importo_dare, saldo As Long
        Dim last_ind_movimneti, last_ind_scalare As Integer
        Dim changes_performed As Boolean
        Dim l_nota As String = ""
        'qui faccio il seek dell'ultima posizione della lista scalare con valuta compatibile per la riga scalare
        comparatore.data_confronto = ptr_scalare.valuta
        ' Gives the last scalare row accepted by ValutaScalareNonSuccessiva for the new row's
        ' valuta, or -1 when none. The new row is merged into that row or inserted right after it.
        last_ind_scalare = m_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        Dim ptr_movimento_da_inserire As riga_movimenti
        Dim rettifica_banca, rettifica_ricalcolo As Long
        Dim ultima_valuta_scalare As Date
        ' The fixed early date is used only when no row precedes, so that the equal-valuta branch
        ' is not taken. The full saldi then counts as the change.
        If last_ind_scalare = -1 Then
            'se non trovo record precedenti uso una valuta minima fittizia
            ultima_valuta_scalare = New Date(2, 7, 3)
        Else
            ultima_valuta_scalare = m_lista_scalare(last_ind_scalare).valuta
        End If
        changes_performed = False
        ' A row already exists with the same valuta, so the new data is merged into it instead of
        ' adding a second row for that date.
        If ultima_valuta_scalare = ptr_scalare.valuta Then
            ' saldi are running balances, so the change is the difference between the new and old
            ' cumulative value. Example: old 5,000,000 and new 5,250,000 give saldo = 250,000.
            saldo = ptr_scalare.saldi - m_lista_scalare(last_ind_scalare).saldi
            ' With replacing rettifiche, the generated movement carries only the difference from
            ' what the existing row already has.
            If rettifiche_coincidenti = dati_trimestre.AGGIUNTA_RETTIFICHE_SOSTITUTIVE Then
                rettifica_banca = ptr_scalare.rettifica_banca - m_lista_scalare(last_ind_scalare).rettifica_banca
                rettifica_ricalcolo = ptr_scalare.rettifica_ricalcolo - m_lista_scalare(last_ind_scalare).rettifica_ricalcolo
            Else
                ' With adding rettifiche, the movement carries the new amounts as they are. The
                ' row to be stored is set to the sum of old and new, so the scalare reflects both.
                rettifica_banca = ptr_scalare.rettifica_banca
                rettifica_ricalcolo = ptr_scalare.rettifica_ricalcolo
                ptr_scalare.SetEditableRettificheOnly(rettifica_banca + m_lista_scalare(last_ind_scalare).rettifica_banca,
                                                      rettifica_ricalcolo + m_lista_scalare(last_ind_scalare).rettifica_ricalcolo)
            End If
            'concatena nota
            If String.Compare(m_lista_scalare(last_ind_scalare).nota, ptr_scalare.nota, True) <> 0 Then
                If String.IsNullOrEmpty(m_lista_scalare(last_ind_scalare).nota) = True Then
                    l_nota = ptr_scalare.nota
                ElseIf String.IsNullOrEmpty(ptr_scalare.nota) Then
                    l_nota = m_lista_scalare(last_ind_scalare).nota
                    ptr_scalare.SetEditableNotaOnly(l_nota)
                Else
                    l_nota = m_lista_scalare(last_ind_scalare).nota
                    Dim arr_substrings As String()
                    ' Merges the notes. Each " - "-separated part of the new note is removed from
                    ' the old note, then the remainder and the new note are joined. Example: old
                    ' "A - B" and new "B - C" give "A - B - C". An old note made only of parts of
                    ' the new one gives just the new note.
                    arr_substrings = Split(ptr_scalare.nota, " - ")
                    For Each test_string As String In arr_substrings
                        l_nota = l_nota.Replace(" - " & test_string, vbNullString)
                        l_nota = l_nota.Replace(test_string & " - ", vbNullString)
                        l_nota = l_nota.Replace(test_string, vbNullString)
                    Next
                    l_nota = Trim(l_nota)
                    If String.IsNullOrEmpty(l_nota) = True Then
                        l_nota = ptr_scalare.nota
                    Else
                        l_nota = l_nota & " - " & ptr_scalare.nota
                        ptr_scalare.SetEditableNotaOnly(l_nota)
                    End If
                End If
            Else
                l_nota = ptr_scalare.nota
            End If
            ' Only changes larger than 100,000 in absolute value, in saldo or either rettifica,
            ' replace the row and generate a movement. With the earlier example, 250,000 passes
            ' while a change of 50,000 would only update the note.
            If Math.Abs(saldo) > 100000 Or Math.Abs(rettifica_banca) > 100000 Or Math.Abs(rettifica_ricalcolo) > 100000 Then
                'provvedo quindi a inserire la nuova riga'
                changes_performed = True
                ' Remove and Insert at the same index keep the row's place in valuta order. What
                ' is stored is the result of ptr_scalare.Clone, not ptr_scalare itself.
                m_lista_scalare.RemoveAt(last_ind_scalare)
                m_lista_scalare.Insert(last_ind_scalare, ptr_scalare.Clone)
                'risommo il saldo differenziale al saldo aggregato delle valute posteriori
                For l_ind As Integer = last_ind_scalare + 1 To m_lista_scalare.Count - 1
                    m_lista_scalare(l_ind).saldi += saldo
                Next
            Else
                ' Below the threshold the existing row keeps its amounts and only takes the merged
                ' note, and no movement is created.
                m_lista_scalare(last_ind_scalare).SetEditableNotaOnly(l_nota)
            End If
        Else
            rettifica_banca = ptr_scalare.rettifica_banca
            rettifica_ricalcolo = ptr_scalare.rettifica_ricalcolo
            l_nota = ptr_scalare.nota
            ' With no earlier row, the whole saldi of the new row counts as the change.
            If last_ind_scalare = -1 Then
                saldo = ptr_scalare.saldi
            Else
                saldo = ptr_scalare.saldi - m_lista_scalare(last_ind_scalare).saldi
            End If
            If Math.Abs(saldo) > 100000 Or Math.Abs(rettifica_banca) > 100000 Or Math.Abs(rettifica_ricalcolo) > 100000 Then
                'provvedo quindi a inserire la nuova riga'
                changes_performed = True
                ' Placed right after the last row accepted by the predicate. Later rows then get
                ' the change added, starting past the inserted one.
                m_lista_scalare.Insert(last_ind_scalare + 1, ptr_scalare.Clone)
                'risommo il saldo differenziale al saldo aggregato delle valute posteriori
                For l_ind As Integer = last_ind_scalare + 2 To m_lista_scalare.Count - 1
                    m_lista_scalare(l_ind).saldi += saldo
                Next
            End If
        End If
        If changes_performed = True Then
            'creo un movimento corrispondente alla variazione introdotta dalla riga scalare
            importo_dare = 0
            importo_avere = 0
            ' A positive change becomes an avere amount, and a negative one becomes dare with its
            ' sign flipped. Example: -80,000 gives dare 80,000. A change only in rettifiche (saldo
            ' 0) produces a movement with both amounts 0.
            If saldo > 0 Then
                importo_avere = saldo
            ElseIf saldo < 0 Then
                importo_dare = 0 - saldo
                ' A dare movement generated from the scalare always gets tipo_rimessa.mai,
                ' whatever default the quarter passed.
                default_tipo_rimessa = tipo_rimessa.mai
            End If
            ptr_movimento_da_inserire = New riga_movimenti
            ptr_movimento_da_inserire.SetEditableData(data_default_operazione_scalare, ptr_scalare.valuta, importo_dare, importo_avere,
                                                      tipo_operazione.generica_da_scalare, default_tipo_rimessa, rettifica_banca,
                                                      rettifica_ricalcolo, l_nota)
            ' offset_posizione is ByRef and shared across all rows of the update. Each generated
            ' movement gets the next position number, so positions keep increasing from quarter to
            ' quarter.
            offset_posizione += 1
            ptr_movimento_da_inserire.posizione = offset_posizione
            'la posizione determina la precedenza del movimento rispetto ai movimenti con la stessa valuta
            loc_lista_movimenti.Add(ptr_movimento_da_inserire)
            comparatore.data_confronto = ptr_scalare.valuta
            ' Inserted after the last movement accepted by ValutaMovimentiNonSuccessiva for that
            ' valuta, which keeps m_lista_movimenti in valuta order without a full sort.
            last_ind_movimneti = m_lista_movimenti.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
            m_lista_movimenti.Insert(last_ind_movimneti + 1, ptr_movimento_da_inserire)
            ptr_movimento_da_inserire = Nothing
        End If
    End Sub
    Private Sub aggiungi_liste_costi_competenze(ByVal trimestre As dati_trimestre)
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.aggiungi_liste_costi_competenze(): This object has been disposed.")
        End If
        Dim loc_plista_comp As List(Of riga_movimenti)
        Dim loc_plista_costo As List(Of riga_condizioni_competenza)
        ' The count recorded before appending marks where this quarter's rows begin. Example: 10
        ' rows already present and 3 new ones give GetRange(10, 3), exactly the appended rows.
        Dim loc_iesima_nuova_posizione_costo As Integer = m_lista_tassi_debito.Count
        Dim loc_ptr_costo_debito, loc_ptr_costo_credito, loc_ptr_costo_CMS As riga_condizioni_competenza
        Dim loc_ptr_comp As riga_movimenti
        'i costi da inserire sono gia' in ordine cronologico'
        For Each loc_ptr_costo_debito In trimestre.lista_tassi_debito
            ' What is appended is the result of each row's Clone call. The quarter's own lists are
            ' not converted or changed here.
            m_lista_tassi_debito.Add(loc_ptr_costo_debito.Clone)
        Next
        'poi la conversione dei nuovi elementi se in lire
        If trimestre.tipo_valuta = tipo_valuta.lira AndAlso trimestre.lista_tassi_debito.Count > 0 Then
            loc_plista_costo = m_lista_tassi_debito.GetRange(loc_iesima_nuova_posizione_costo,
                                                             trimestre.lista_tassi_debito.Count)
            riga_condizioni_competenza.Converti_Lira2Euro(loc_plista_costo)
            loc_plista_costo.Clear()
            loc_plista_costo = Nothing
        End If
        loc_iesima_nuova_posizione_costo = m_lista_tassi_credito.Count
        For Each loc_ptr_costo_credito In trimestre.lista_tassi_credito
            m_lista_tassi_credito.Add(loc_ptr_costo_credito.Clone)
        Next
        If trimestre.tipo_valuta = tipo_valuta.lira AndAlso trimestre.lista_tassi_credito.Count > 0 Then
            loc_plista_costo = m_lista_tassi_credito.GetRange(loc_iesima_nuova_posizione_costo,
                                                              trimestre.lista_tassi_credito.Count)
            riga_condizioni_competenza.Converti_Lira2Euro(loc_plista_costo)
            loc_plista_costo.Clear()
            loc_plista_costo = Nothing
        End If
        loc_iesima_nuova_posizione_costo = m_lista_CMS.Count
        For Each loc_ptr_costo_CMS In trimestre.lista_CMS
            m_lista_CMS.Add(loc_ptr_costo_CMS.Clone)
        Next
        If trimestre.tipo_valuta = tipo_valuta.lira AndAlso trimestre.lista_CMS.Count > 0 Then
            loc_plista_costo = m_lista_CMS.GetRange(loc_iesima_nuova_posizione_costo,
                                                    trimestre.lista_CMS.Count)
            riga_condizioni_competenza.Converti_Lira2Euro(loc_plista_costo)
            loc_plista_costo.Clear()
            loc_plista_costo = Nothing
        End If
        ' Paper competences are converted with the riga_movimenti converter, while the three cost
        ' lists use the riga_condizioni_competenza one.
        loc_iesima_nuova_posizione_costo = m_lista_competenze_cartacee.Count
        For Each loc_ptr_comp In trimestre.lista_competenze_cartacee
            m_lista_competenze_cartacee.Add(loc_ptr_comp.Clone)
        Next
        If trimestre.tipo_valuta = tipo_valuta.lira AndAlso trimestre.lista_competenze_cartacee.Count > 0 Then
            loc_plista_comp = m_lista_competenze_cartacee.GetRange(loc_iesima_nuova_posizione_costo,
                                                                   trimestre.lista_competenze_cartacee.Count)
            riga_movimenti.Converti_Lira2Euro(loc_plista_comp)
            loc_plista_comp.Clear()
            loc_plista_comp = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Ricostruisce la lista scalare a partire dalla lista movimenti, aggregando per data valuta saldi, rettifiche e note.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function AggiornaScalareDaMovimenti() As Boolean
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.AggiornaScalareDaMovimenti(): This object has been disposed.")
        End If
        ' Flushing the scalare also resets m_postergati_scalare to 0. The scalare is rebuilt
        ' entirely from the movements accumulated so far, including those generated from earlier
        ' scalare quarters.
        Flush_lista_scalare()
        ' With no movements the scalare is left empty and the result is still True. No path in
        ' this function returns False.
        If m_lista_movimenti.Count = 0 Then Return True
        'ordino la lista movimenti
        m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
        Dim last_valuta As Date = m_lista_movimenti(0).valuta
        Dim incr_nota As String
        Dim ptr_riga_scalare As riga_scalare
        Dim begin_rett_1, begin_rett_2 As Long
        Dim begin_saldo As Long = 0
        begin_rett_1 = 0
        begin_rett_2 = 0
        incr_nota = ""
        Dim ptr_riga_movimenti As riga_movimenti
        Dim arr_substrings As String()
        For Each ptr_riga_movimenti In m_lista_movimenti
            ' Movements with the same valuta are merged into one scalare row. The running balance
            ' keeps accumulating, the two rettifiche are summed only within the date, and notes
            ' are merged the same way as in inserisci_riga_scalare.
            If last_valuta = ptr_riga_movimenti.valuta Then
                ' begin_saldo is never reset, so every row holds the running balance. Example:
                ' +100 and -30 on 1 January, then +50 on 5 January, give rows (1 January, 70) and
                ' (5 January, 120).
                begin_saldo += ptr_riga_movimenti.avere - ptr_riga_movimenti.dare
                begin_rett_1 += ptr_riga_movimenti.rettifica_banca
                begin_rett_2 += ptr_riga_movimenti.rettifica_ricalcolo
                If String.IsNullOrEmpty(incr_nota) = True Then
                    incr_nota = ptr_riga_movimenti.nota
                ElseIf String.IsNullOrEmpty(ptr_riga_movimenti.nota) = False Then
                    arr_substrings = Split(ptr_riga_movimenti.nota, " - ")
                    For Each test_string As String In arr_substrings
                        incr_nota = incr_nota.Replace(" - " & test_string, vbNullString)
                        incr_nota = incr_nota.Replace(test_string & " - ", vbNullString)
                        incr_nota = incr_nota.Replace(test_string, vbNullString)
                    Next
                    incr_nota = Trim(incr_nota)
                    If String.IsNullOrEmpty(incr_nota) = True Then
                        incr_nota = ptr_riga_movimenti.nota
                    Else
                        incr_nota = incr_nota & " - " & ptr_riga_movimenti.nota
                    End If
                End If
            Else
                ' A new valuta closes the previous group. Its row is written with the totals
                ' gathered so far, and the group for the new date then starts.
                ptr_riga_scalare = New riga_scalare
                ptr_riga_scalare.SetEditableData(last_valuta, begin_saldo, begin_rett_1, begin_rett_2,
                                                 incr_nota)
                m_lista_scalare.Add(ptr_riga_scalare)
                ptr_riga_scalare = Nothing
                last_valuta = ptr_riga_movimenti.valuta
                ' The running balance adds the new movement, while rettifiche and note restart
                ' from this movement alone.
                begin_saldo += ptr_riga_movimenti.avere - ptr_riga_movimenti.dare
                begin_rett_1 = ptr_riga_movimenti.rettifica_banca
                begin_rett_2 = ptr_riga_movimenti.rettifica_ricalcolo
                incr_nota = ptr_riga_movimenti.nota
            End If
        Next
        'inserisco l'ultima riga'
        ptr_riga_scalare = New riga_scalare
        ' The loop writes a row only when the date changes, so the last group is written here
        ' after the loop.
        ptr_riga_scalare.SetEditableData(last_valuta, begin_saldo, begin_rett_1, begin_rett_2,
                                         incr_nota)
        m_lista_scalare.Add(ptr_riga_scalare)
        ptr_riga_scalare = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Aggiorna il saldo iniziale movimenti di ogni trimestre allocato. Per i trimestri caricati per movimenti il saldo
    ''' finale e' ottenuto dalla somma algebrica dei movimenti, per quelli caricati per scalare dall'ultimo saldo della lista scalare.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Aggiorna_saldi_iniziali() As Boolean
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.Aggiorna_saldi_iniziali(): This object has been disposed.")
        End If
        Dim saldo_trim As Long
        Dim loc_anno As Integer
        Dim loc_quarto As Byte
        Dim ptr_trimestre As dati_trimestre
        Dim saldo_fin As Long
        ' Chronological list of allocated quarters. Only its first element is used, as the
        ' starting point of the walk.
        Dim loc_plista As List(Of dati_trimestre) = Me.get_trimestri_allocati
        If IsNothing(loc_plista) OrElse loc_plista.Count = 0 Then Return True
        Abilita_cursore_attesa()
        'primo trimestre allocato
        loc_anno = loc_plista(0).anno
        loc_quarto = loc_plista(0).quarto
        loc_plista.Clear()
        loc_plista = Nothing
        'inizializzo il saldo del primo trimestre
        saldo_fin = 0
        ' Walks every quarter from the earliest allocated one up to year 2100, quarter 4.
        ' Unallocated quarters are skipped without changing the running balance.
        Do While loc_anno < 2100 OrElse (loc_anno = 2100 And loc_quarto <= 4)
            ptr_trimestre = m_lista_trimestri(loc_anno - ANNO_OFFSET, loc_quarto - 1)
            If IsNothing(ptr_trimestre) = False Then
                ' Each allocated quarter receives the running euro balance as its starting
                ' balance, converted to lire first when the quarter is kept in lire.
                saldo_trim = saldo_fin
                If ptr_trimestre.tipo_valuta = tipo_valuta.lira Then
                    riga_movimenti.Converti_Euro2Lira(saldo_trim)
                End If
                ptr_trimestre.saldo_iniziale_movimenti = saldo_trim
                ' A movimenti quarter moves the balance forward by the sum of its movements.
                ' Example: +500 and -200 take a running 1,000 to 1,300. An empty quarter leaves
                ' the balance unchanged.
                If ptr_trimestre.tipo_inserimento = INS_MOVIMENTI Then
                    If ptr_trimestre.IsEmpty = False AndAlso
                        IsNothing(ptr_trimestre.lista_movimenti) = False AndAlso
                        ptr_trimestre.lista_movimenti.Count > 0 Then
                        saldo_trim = 0
                        For Each riga_movimento As riga_movimenti In ptr_trimestre.lista_movimenti
                            saldo_trim += riga_movimento.avere - riga_movimento.dare
                        Next
                        If ptr_trimestre.tipo_valuta = tipo_valuta.lira Then
                            riga_movimenti.Converti_Lira2Euro(saldo_trim)
                        End If
                        saldo_fin += saldo_trim
                    End If
                Else
                    ' A scalare quarter replaces the running balance with its own last saldi,
                    ' since scalare rows are cumulative. Example: running 1,300 and last saldi
                    ' 2,000 give 2,000 for the next quarter.
                    If ptr_trimestre.IsEmpty = False AndAlso
                       IsNothing(ptr_trimestre.lista_scalare) = False AndAlso
                       ptr_trimestre.lista_scalare.Count > 0 Then
                        saldo_trim = ptr_trimestre.lista_scalare(ptr_trimestre.lista_scalare.Count - 1).saldi
                        If ptr_trimestre.tipo_valuta = tipo_valuta.lira Then
                            riga_scalare.Converti_Lira2Euro(saldo_trim)
                        End If
                        saldo_fin = saldo_trim
                    End If
                End If
            End If
            If loc_quarto = 4 Then
                loc_quarto = 1
                loc_anno += 1
            Else
                loc_quarto += 1
            End If
        Loop
        Ripristina_cursore()

        Return True
    End Function
    ''' <summary>
    ''' Associa ai movimenti del conto le competenze cartacee (interessi creditori e debitori, CMS e spese) di ciascun trimestre consistente,
    ''' impostando la rettifica ricalcolo del movimento individuato. Gli esiti dell'associazione (errori e avvertimenti) vengono scritti in un
    ''' file di log che, se non vuoto, viene proposto all'utente.
    ''' </summary>
    ''' <returns>True se l'associazione e' andata a buon fine, False altrimenti</returns>
    ''' <remarks></remarks>
    Public Function Associa_competenze(ByRef conto_aggiornato As Boolean,
                                       ByVal l_silent_mode As Boolean,
                                       Optional ByVal lcreditori_in_conto As Boolean = False) As Boolean
        ' Runs through each consistent quarter's paper competences, in euro. It looks among the
        ' account movements on the competence's valuta for the one that books it, and sets that
        ' movement's rettifica_ricalcolo. Problems go to a log file. Flag 1 means errors, and the
        ' method returns False. Flag 2 means a runtime failure or a failed rebuild; it returns
        ' False and shows a message even in silent mode.
        Dim data_operazione, debito_data, CMS_data, debitori_data, altre_spese_data As Date
        Dim plist_comp As List(Of riga_movimenti)
        Dim consistente As Boolean
        Dim loc_i, flag_error As Integer
        Dim last_message As String
        Dim log_reader As IO.StreamReader = Nothing
        Dim log_writer As IO.StreamWriter = Nothing
        Dim intestazione_log, auxline As String
        Dim tutte_insieme, debito_insieme, spese_insieme As Boolean
        Dim loc_i2 As Integer
        Dim file_name As String = ""
        plist_comp = New List(Of riga_movimenti)
        last_message = ""
        flag_error = 0
        Dim ptr_riga_comp As riga_movimenti
        ' A Static local in an instance method keeps its value per instance between calls. It
        ' records which creditori option the last association used on this account.
        Static creditori_in_conto_associati As Boolean = False
        intestazione_log = DateTime.Now.ToString & ": log errori/eccezioni generate dall'associazione competenze del conto '" & Me.IDstringa & "'"
        conto_aggiornato = False
        consistente = Me.IsConsistente
        'se le competenze sono gia' state associate con le stesse opzioni non occorre ripetere l'associazione
        If creditori_in_conto_associati = lcreditori_in_conto And m_competenze_associate Then
            If consistente Then Return True
        End If
        If consistente = False Then Return False
        Dim subrettifica_creditori, totale_competenza, creditori_competenza, debito_competenza, CMS_competenza, debitori_competenza, altre_spese_competenza As Long
        Dim ptr_trimestre1, ptr_trimestre2 As dati_trimestre
        Dim totale_data, creditori_data As Date
        Dim debitori_associati, CMS_associate As Boolean
        Try
            ' The option and the cleared flag are stored before any work. A failed run therefore
            ' leaves m_competenze_associate False, and the next call runs again.
            creditori_in_conto_associati = lcreditori_in_conto
            m_competenze_associate = False
            file_name = Genera_nome_file(NOME_DIRECTORY_CORRENTE, NOME_FILE_CORRENTE,
                                               "ASSOCIAZIONI", "txt")

            ' The log file is overwritten on each run. The preliminary note and the header are
            ' written first, and the header line is how the check at the end finds where messages
            ' start.
            log_writer = My.Computer.FileSystem.OpenTextFileWriter(file_name, False)
            If IsNothing(log_writer) = False Then
                log_writer.WriteLine("NOTA PRELIMINARE" & vbCr & vbLf & "Il programma cerca tra i movimenti caricati il movimento di addebito/accredito di valuta e importo pari alla somma algebrica " &
                    "delle competenze inserite in fase di caricamento (in elementi competenze). Se non trova un movimento rispondente a tali requisiti, nel seguito di questo file " &
                    "viene riportata la segnalazione di 'ERRORE'. In tal caso è necessario tornare all’inserimento dati e correggere l'anomalia, controllando importo e valuta " &
                    "del movimento di addebito competenze; " &
                    "in caso contrario i risultati NON SONO ATTENDIBILI." & vbCr & vbLf &
                    "Se invece il programma trova rispondenza con un movimento, ma esso non riporta una descrizione compatibile con addebito/accredito competenze (o eventuali " &
                    "storni/rettifiche), nel seguito di questo file viene riportata la segnalazione di 'ATTENZIONE'. Allo stesso modo, viene riportata la segnalazione di " &
                    "ATTENZIONE nel caso di caricamento per scalare in cui di norma alla data di addebito delle competenze non viene trovato un movimento di importo " &
                    "esattamente pari a quello delle competenze stesse. I messaggi di ATTENZIONE segnalano quindi potenziali incongruenze che comunque non inficiano " &
                    "la correttezza dei risultati.")
                log_writer.WriteLine(vbTab)
                log_writer.WriteLine(intestazione_log)
                log_writer.WriteLine(vbTab)
            End If
            'se le rettifiche sono gia' state modificate da una precedente associazione occorre riaggiornare il conto
            If m_rettifiche_modificate Then
                If l_silent_mode = False Then
                    MsgBox("E' necessario operare sul conto per eliminare eventuali associazioni delle competenze cartacee effettuate in precedenza.", MsgBoxStyle.Information, MSG0x0000)
                End If

                conto_aggiornato = True

                If Me.AggiornaConto(m_anno_ultimo_aggiornamento,
                                    m_quarto_ultimo_aggiornamento, False, l_silent_mode) = False Then
                    last_message = "ERRORE nell'aggiornamento del conto storico complessivo"
                    If IsNothing(log_writer) = False Then
                        log_writer.WriteLine(last_message)
                    End If
                    flag_error = 2
                End If
            End If
            ' Marked before the first rettifica is written, so that even a partial or failed run
            ' forces a rebuild next time.
            m_rettifiche_modificate = True
            Abilita_cursore_attesa()
            If flag_error = 0 And IsNothing(m_lista_movimenti) = False And
                                          IsNothing(Me.lista_trimestri_consistenti) = False Then
                ' The matching methods scan backwards from the last movement of a given valuta and
                ' stop at the first different date, so the movements must be sorted by valuta
                ' here.
                m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataValuta)
                ' The loop bound is evaluated once. Each Me.lista_trimestri_consistenti inside the
                ' loop rebuilds the list, and it yields the same quarters because the flags do not
                ' change during the loop.
                For loc_i = 0 To Me.lista_trimestri_consistenti.Count - 1
                    totale_competenza = 0
                    creditori_competenza = 0
                    debito_competenza = 0
                    debitori_competenza = 0
                    CMS_competenza = 0
                    altre_spese_competenza = 0
                    subrettifica_creditori = 0
                    ptr_trimestre1 = Me.lista_trimestri_consistenti(loc_i)
                    ' The following consistent quarter, or Nothing for the last one, is passed to
                    ' the value search. There it allows the fallback adjustment when that quarter
                    ' was entered as scalare.
                    If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                        ptr_trimestre2 = Me.lista_trimestri_consistenti(loc_i + 1)
                    Else
                        ptr_trimestre2 = Nothing
                    End If
                    If plist_comp.Count > 0 Then
                        plist_comp.Clear()
                    End If
                    ' Works on clones so that the lire-to-euro conversion does not alter the
                    ' quarter's stored competences.
                    For Each ptr_riga_comp In ptr_trimestre1.lista_competenze_cartacee
                        plist_comp.Add(ptr_riga_comp.Clone)
                    Next
                    ' A quarter without paper competences is skipped silently.
                    If plist_comp.Count = 0 Then Continue For
                    If ptr_trimestre1.tipo_valuta = tipo_valuta.lira Then
                        riga_movimenti.Converti_Lira2Euro(plist_comp)
                    End If
                    ' Expected layout of the list. Row 0 holds creditor interest or a dare
                    ' reversal. Row 1 holds debtor interest or an avere reversal. Row 2 holds CMS
                    ' or an avere reversal. Rows from 3 on are other charges. Any layout break
                    ' ends this quarter with an error.
                    ptr_riga_comp = plist_comp(0)
                    'la prima riga deve essere un interesse creditore oppure uno storno in dare
                    If ptr_riga_comp.descrizione <> riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) _
                        AndAlso Not (riga_movimenti.Is_storno_dare(ptr_riga_comp.descrizione) And ptr_riga_comp.avere < ptr_riga_comp.dare) Then
                        last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                          "il primo movimento nella lista delle competenze cartacee non è un interesse creditori oppure uno storno in dare"
                        If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                            last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                        End If

                        If IsNothing(log_writer) = False Then
                            log_writer.WriteLine(last_message)
                        End If
                        flag_error = 1
                        Continue For
                    End If
                    ' Amounts are signed as avere - dare. Credits are positive and charges
                    ' negative throughout the sums below.
                    totale_competenza = ptr_riga_comp.avere - ptr_riga_comp.dare
                    totale_data = ptr_riga_comp.valuta
                    creditori_competenza = ptr_riga_comp.avere - ptr_riga_comp.dare
                    creditori_data = ptr_riga_comp.valuta
                    tutte_insieme = True
                    debito_insieme = True
                    spese_insieme = True
                    ' With lcreditori_in_conto, the creditor amount becomes a subrettifica. The
                    ' matched movement's rettifica becomes -(its amount) + creditors. Example: a
                    ' movement of avere 1,000 with creditors 1,000 gets 0 instead of -1,000, so
                    ' the creditor interest stays in the balance.
                    If lcreditori_in_conto Then
                        subrettifica_creditori = creditori_competenza
                    Else
                        subrettifica_creditori = 0
                    End If
                    ' Rows from 1 on are summed into the debit total (debtor interest, CMS and
                    ' charges), and each is also sorted into its own category by description and
                    ' position.
                    For loc_i2 = 1 To plist_comp.Count - 1
                        ptr_riga_comp = plist_comp(loc_i2)
                        'gli interessi creditori possono stare solo nella prima riga
                        If ptr_riga_comp.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) Then
                            last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                              "interessi creditori presenti successivamente alla prima riga"
                            If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                                last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                            End If

                            If IsNothing(log_writer) = False Then
                                log_writer.WriteLine(last_message)
                            End If
                            flag_error = 1
                            GoTo prossimo_trimestre
                        End If
                        totale_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                        ' debito_data ends up as the valuta of the last row. It is used only when
                        ' debito_insieme says all debit rows share one date.
                        debito_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                        debito_data = ptr_riga_comp.valuta
                        If ptr_riga_comp.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito) Then
                            ' Debtor interest is accepted only at row 1; in any other position the
                            ' whole quarter is abandoned via prossimo_trimestre.
                            If loc_i2 <> 1 Then
                                last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                                  "interessi debitori presenti successivamente alla seconda riga"
                                If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                                    last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                                End If

                                If IsNothing(log_writer) = False Then
                                    log_writer.WriteLine(last_message)
                                End If
                                flag_error = 1
                                GoTo prossimo_trimestre
                            End If
                            debitori_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                            debitori_data = ptr_riga_comp.valuta
                        ElseIf riga_movimenti.Is_storno_avere(ptr_riga_comp.descrizione) And ptr_riga_comp.avere > ptr_riga_comp.dare _
                            And loc_i2 = 1 Then
                            debitori_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                            debitori_data = ptr_riga_comp.valuta
                        ElseIf ptr_riga_comp.descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS) Then
                            ' CMS is accepted only at row 2. A reversal counts as debtor interest
                            ' at row 1 or as CMS at row 2 only when it is an avere reversal with
                            ' avere > dare.
                            If loc_i2 <> 2 Then
                                last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                                  "CMS presenti nella seconda riga o successivamente alla terza riga"
                                If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                                    last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                                End If

                                If IsNothing(log_writer) = False Then
                                    log_writer.WriteLine(last_message)
                                End If
                                flag_error = 1
                                GoTo prossimo_trimestre
                            End If
                            CMS_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                            CMS_data = ptr_riga_comp.valuta
                        ElseIf riga_movimenti.Is_storno_avere(ptr_riga_comp.descrizione) And ptr_riga_comp.avere > ptr_riga_comp.dare _
                            And loc_i2 = 2 Then
                            CMS_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                            CMS_data = ptr_riga_comp.valuta
                        Else
                            ' Anything else, including a reversal in another position, counts as
                            ' an other charge.
                            altre_spese_competenza += ptr_riga_comp.avere - ptr_riga_comp.dare
                            altre_spese_data = ptr_riga_comp.valuta
                        End If
                        ' Each row is compared with the previous one. Any change clears
                        ' tutte_insieme. From row 2 on, a change clears debito_insieme, so rows 1
                        ' onward must share a date. From row 4 on, a change clears spese_insieme,
                        ' so rows 3 onward must share a date.
                        If ptr_riga_comp.valuta <> plist_comp(loc_i2 - 1).valuta Then
                            tutte_insieme = False
                            If loc_i2 > 1 Then debito_insieme = False
                            If loc_i2 > 3 Then spese_insieme = False
                        End If
                    Next
                    'inizio checks di coerenza
                    If tutte_insieme And totale_competenza = 0 And subrettifica_creditori = 0 Then Continue For
                    ' Quarters whose rows share one valuta and sum to zero, with no subrettifica,
                    ' are skipped before this point. When all rows share one valuta, a single
                    ' movement for the total is tried first: by description, then by value. Only
                    ' if both fail does the search split by category.
                    If tutte_insieme Then
                        'tutte le competenze hanno la stessa valuta: cerco un movimento complessivo
                        If Associa_movimento_per_descrizione(totale_data, totale_competenza, subrettifica_creditori,
                                                             tipo_ricerca.globale, ptr_trimestre1, data_operazione,
                                                             ptr_trimestre2, log_writer) = True Then
                            Continue For
                        End If
                        If Associa_movimento_per_valore(totale_data, totale_competenza, subrettifica_creditori,
                                                        tipo_ricerca.globale, ptr_trimestre1, data_operazione,
                                                        ptr_trimestre2, log_writer) = True Then
                            Continue For
                        End If
                        ' A zero total that has to keep creditor interest (subrettifica not 0)
                        ' cannot be split further, so this is an error for the quarter.
                        If totale_competenza = 0 Then
                            last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                              "impossibile identificare un movimento unico a saldo 0 nel quale mantenere gli interessi creditori"
                            If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                                last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                            End If

                            If IsNothing(log_writer) = False Then
                                log_writer.WriteLine(last_message)
                            End If
                            flag_error = 1
                            Continue For
                        End If
                    End If
                    ' Creditor interest is matched on its own, first by description and then by
                    ' value. A zero creditor amount needs no movement.
                    If creditori_competenza <> 0 AndAlso
                        Associa_movimento_per_descrizione(creditori_data, creditori_competenza, subrettifica_creditori,
                                                          tipo_ricerca.solo_creditori, ptr_trimestre1, data_operazione,
                                                          ptr_trimestre2, log_writer) = False AndAlso
                        Associa_movimento_per_valore(creditori_data, creditori_competenza, subrettifica_creditori,
                                                     tipo_ricerca.solo_creditori, ptr_trimestre1, data_operazione,
                                                     ptr_trimestre2, log_writer) = False Then
                        last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                          "impossibile identificare un movimento compatibile con gli interessi creditori"
                        If tutte_insieme Then
                            last_message &= "," & vbCr & vbLf & vbTab & "non avendo trovato un movimento complessivo per tutte le competenze " &
                                "le quali hanno tutte medesima valuta"
                        End If
                        If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                            last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                        End If

                        If IsNothing(log_writer) = False Then
                            log_writer.WriteLine(last_message)
                        End If
                        flag_error = 1
                        Continue For
                    End If
                    ' When all debit rows share a date, one movement for the whole debit total is
                    ' tried before splitting into debtor interest, CMS and charges. A match ends
                    ' the quarter.
                    If debito_insieme And debito_competenza <> 0 Then
                        'le competenze a debito hanno la stessa valuta: cerco un movimento complessivo
                        If Associa_movimento_per_descrizione(debito_data, debito_competenza,
                                                             0, tipo_ricerca.tutti_debito, ptr_trimestre1, data_operazione,
                                                             ptr_trimestre2, log_writer) = True Then
                            Continue For
                        End If
                        If Associa_movimento_per_valore(debito_data, debito_competenza,
                                                        0, tipo_ricerca.tutti_debito, ptr_trimestre1, data_operazione,
                                                        ptr_trimestre2, log_writer) = True Then
                            Continue For
                        End If
                    End If
                    ' Both start True, so a category with a zero amount counts as matched without
                    ' any search.
                    debitori_associati = True
                    CMS_associate = True
                    If debitori_competenza <> 0 Then
                        debitori_associati = Associa_movimento_per_descrizione(debitori_data, debitori_competenza,
                                                                               0, tipo_ricerca.solo_debitori, ptr_trimestre1, data_operazione,
                                                                               ptr_trimestre2, log_writer) OrElse
                                             Associa_movimento_per_valore(debitori_data, debitori_competenza,
                                                                          0, tipo_ricerca.solo_debitori, ptr_trimestre1, data_operazione,
                                                                          ptr_trimestre2, log_writer)
                    End If
                    If CMS_competenza <> 0 Then
                        CMS_associate = Associa_movimento_per_descrizione(CMS_data, CMS_competenza,
                                                                          0, tipo_ricerca.solo_CMS, ptr_trimestre1, data_operazione,
                                                                          ptr_trimestre2, log_writer) OrElse
                                        Associa_movimento_per_valore(CMS_data, CMS_competenza,
                                                                     0, tipo_ricerca.solo_CMS, ptr_trimestre1, data_operazione,
                                                                     ptr_trimestre2, log_writer)
                    End If
                    ' Exactly one of debitori or CMS unmatched is an error. When both are
                    ' unmatched with different dates, that is an error too. With the same valuta
                    ' and a non-zero sum one more search runs on their sum, and only its failure
                    ' is logged. With the same valuta, a zero sum or a summed search that succeeds
                    ' goes on to the spese without an error.
                    If debitori_associati = False And CMS_associate Then
                        last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                                   "impossibile identificare un movimento compatibile con gli interessi debitori"
                        If debito_insieme Then
                            last_message &= "," & vbCr & vbLf & vbTab & "non avendo trovato un movimento complessivo per tutte le competenze a debito (int. debitori, CMS, spese) " &
                                    "le quali hanno tutte medesima valuta"
                        End If
                        If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                            last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                        End If

                        If IsNothing(log_writer) = False Then
                            log_writer.WriteLine(last_message)
                        End If
                        flag_error = 1
                    ElseIf CMS_associate = False And debitori_associati Then
                        last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                                   "impossibile identificare un movimento compatibile con le CMS"
                        If debito_insieme Then
                            last_message &= "," & vbCr & vbLf & vbTab & "non avendo trovato un movimento complessivo per tutte le competenze a debito (int. debitori, CMS, spese) " &
                                    "le quali hanno tutte medesima valuta"
                        End If
                        If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                            last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                        End If

                        If IsNothing(log_writer) = False Then
                            log_writer.WriteLine(last_message)
                        End If
                        flag_error = 1
                    ElseIf debitori_associati = False And CMS_associate = False AndAlso
                        (debitori_data <> CMS_data OrElse (debitori_competenza + CMS_competenza <> 0 AndAlso
                        Associa_movimento_per_descrizione(debitori_data, debitori_competenza + CMS_competenza,
                                                          0, tipo_ricerca.debito_no_spese, ptr_trimestre1, data_operazione,
                                                          ptr_trimestre2, log_writer) = False AndAlso
                        Associa_movimento_per_valore(debitori_data, debitori_competenza + CMS_competenza,
                                                     0, tipo_ricerca.debito_no_spese, ptr_trimestre1, data_operazione,
                                                     ptr_trimestre2, log_writer) = False)) Then
                        last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                          "impossibile identificare un movimento compatibile con CMS e interessi debitori, né singolarmente " &
                          "né tra essi sommati"
                        If debito_insieme Then
                            last_message &= "," & vbCr & vbLf & vbTab & "non avendo trovato un movimento complessivo per tutte le competenze a debito (int. debitori, CMS, spese) " &
                                    "le quali hanno tutte medesima valuta"
                        End If
                        If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                            last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                        End If

                        If IsNothing(log_writer) = False Then
                            log_writer.WriteLine(last_message)
                        End If
                        flag_error = 1
                    Else
                        ' Reached only when debtor interest and CMS are settled without error.
                        ' Charges are matched as one total when they share a date, and otherwise
                        ' row by row.
                        If spese_insieme And altre_spese_competenza <> 0 Then
                            'le spese hanno la stessa valuta: cerco un movimento complessivo
                            If Associa_movimento_per_descrizione(altre_spese_data, altre_spese_competenza,
                                                                 0, tipo_ricerca.solo_spese, ptr_trimestre1, data_operazione,
                                                                 ptr_trimestre2, log_writer) = True Then
                                Continue For
                            End If
                            If Associa_movimento_per_valore(altre_spese_data, altre_spese_competenza,
                                                            0, tipo_ricerca.solo_spese, ptr_trimestre1, data_operazione,
                                                            ptr_trimestre2, log_writer) = True Then
                                Continue For
                            End If
                        End If
                        ' Row-by-row matching of charges from row 3 on. Zero rows are skipped, and
                        ' each failed row logs its own error without stopping the other rows.
                        For loc_i2 = 3 To plist_comp.Count - 1
                            If plist_comp(loc_i2).avere - plist_comp(loc_i2).dare <> 0 AndAlso
                                Associa_movimento_per_descrizione(plist_comp(loc_i2).valuta,
                                                                  plist_comp(loc_i2).avere - plist_comp(loc_i2).dare,
                                                                  0, tipo_ricerca.solo_spese, ptr_trimestre1, data_operazione,
                                                                  ptr_trimestre2, log_writer) = False AndAlso
                                Associa_movimento_per_valore(plist_comp(loc_i2).valuta,
                                                             plist_comp(loc_i2).avere - plist_comp(loc_i2).dare,
                                                             0, tipo_ricerca.solo_spese, ptr_trimestre1, data_operazione,
                                                             ptr_trimestre2, log_writer) = False Then
                                last_message = "ERRORE nel trimestre " & ptr_trimestre1.quarto.ToString & ", anno " & ptr_trimestre1.anno.ToString & ": " &
                                    "impossibile identificare un movimento compatibile con la voce di spesa alla riga " & (loc_i2 + 1).ToString
                                If spese_insieme Then
                                    last_message &= "," & vbCr & vbLf & vbTab & "non avendo trovato un movimento complessivo per tutte le spese " & "le quali hanno tutte medesima valuta"
                                End If
                                If loc_i < Me.lista_trimestri_consistenti.Count - 1 Then
                                    last_message &= vbCr & vbLf & vbTab & "salto al trimestre successivo..."
                                End If

                                If IsNothing(log_writer) = False Then
                                    log_writer.WriteLine(last_message)
                                End If
                                flag_error = 1
                            End If
                        Next
                    End If
' Target of the GoTo used when the row layout is invalid. It moves on to the next quarter.
prossimo_trimestre:
                Next
            End If
        Catch ex As Exception
            ' Any exception ends the whole association as a runtime failure. Rettifiche already
            ' written stay in place, and m_rettifiche_modificate forces a rebuild next time.
            flag_error = 2
        Finally
            If plist_comp.Count > 0 Then plist_comp.Clear()
            plist_comp = Nothing
            ptr_riga_comp = Nothing
            ptr_trimestre1 = Nothing
            ' The movement list goes back to data operazione order whether or not the run
            ' succeeded, and the log is closed before it is read again below.
            m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)
            If IsNothing(log_writer) = False Then
                log_writer.Close()
            End If
            Ripristina_cursore()
        End Try
        If flag_error = 2 Then
            MsgBox("Errore di runtime durante l'associazione delle competenze cartacee ai movimenti del conto.", MsgBoxStyle.Critical,
                      MSG0x0000)
            Return False
        End If
        ' With errors the log is offered to the user, or deleted in silent mode.
        ' m_competenze_associate stays False, so the next call runs again.
        If flag_error = 1 Then
            If l_silent_mode = False Then
                If MsgBox("L'associazione delle competenze cartacee ai movimenti del conto non è andata a buon fine." &
                          vbCr & vbLf & vbCr & vbLf & "Vuoi controllare ora il file " & file_name,
                          MsgBoxStyle.YesNo Or MsgBoxStyle.Critical,
                          MSG0x0000) = MsgBoxResult.Yes Then
                    Visualizza_file(file_name, True)
                End If
            Else
                My.Computer.FileSystem.DeleteFile(file_name)
            End If

            Return False
        End If

        ' Reads the log back to find out whether any warnings followed the header. The empty log
        ' case is how "no exceptions" is detected.
        If My.Computer.FileSystem.FileExists(file_name) Then
            log_reader = My.Computer.FileSystem.OpenTextFileReader(file_name)
        End If
        If IsNothing(log_reader) = False Then
            'cerco l'intestazione del log e controllo se sono seguiti messaggi
            Do
                ' Comparing a string with Nothing by <> also treats an empty line as Nothing, so
                ' the search stops at the header, an empty line or end of file.
                auxline = log_reader.ReadLine
            Loop While auxline <> Nothing AndAlso String.Compare(auxline.Trim, intestazione_log, False) <> 0
            ' The first read after the header consumes the tab line written after it. The second
            ' read gives the first message, or Nothing when the log has no messages.
            auxline = log_reader.ReadLine
            auxline = log_reader.ReadLine
            log_reader.Close()
            If IsNothing(auxline) = False Then
                If l_silent_mode = False Then
                    If MsgBox("L'associazione delle competenze cartacee ai movimenti del conto è terminata con alcune eccezioni." &
                              vbCr & vbLf & vbCr & vbLf & "Vuoi controllare ora il file " & file_name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) _
                                                                = MsgBoxResult.Yes Then
                        Visualizza_file(file_name, True)
                    End If
                Else
                    My.Computer.FileSystem.DeleteFile(file_name)
                End If
            Else
                My.Computer.FileSystem.DeleteFile(file_name)
            End If
        End If

        ' Set only when no errors were logged. Warnings alone still count as a successful
        ' association.
        m_competenze_associate = True

        Return True
    End Function
    ''' <summary>
    ''' Scans the movements on data_valuta from the latest back, and takes the first whose
    ''' description fits the search kind and whose amount is close to valore. That movement's
    ''' rettifica_ricalcolo becomes -(avere - dare) + subrettifica, and the scalare row for that
    ''' date takes the same change. Returns False when no movement on that date qualifies.
    ''' </summary>
    Private Function Associa_movimento_per_descrizione(ByVal data_valuta As Date,
                                                       ByVal valore As Long,
                                                       ByVal subrettifica As Long,
                                                       ByVal l_tipo_ricerca As tipo_ricerca,
                                                       ByVal trimestre As dati_trimestre,
                                                       ByRef data_operazione As Date,
                                                       Optional ByVal trimestre_successivo As dati_trimestre = Nothing,
                                                       Optional ByVal filewriter As IO.StreamWriter = Nothing) As Boolean
        'ricerca, tra i movimenti con la valuta richiesta, del movimento con descrizione compatibile con la competenza
        'e importo entro la tolleranza ammessa
        Dim index_1, loc_index_1, loc_index_2 As Integer
        Dim mess_out As String = ""
        'trovo l'indice dell'ultimo movimento con valuta non successiva
        comparatore.data_confronto = data_valuta
        ' Both searches use the date just stored in comparatore. loc_index_1 is the last movement
        ' and loc_index_2 the last scalare row accepted for data_valuta. With no movement,
        ' loc_index_1 is -1 and the loop does not run.
        loc_index_1 = m_lista_movimenti.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
        'trovo l'indice dell'ultima riga scalare con valuta non successiva
        loc_index_2 = m_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        ' Going backwards from the last accepted movement and stopping at the first different
        ' valuta limits the scan to that date, given the valuta sort done by Associa_competenze.
        For index_1 = loc_index_1 To 0 Step -1
            'se la data e' differente esco e ritorno 'fallito'
            If m_lista_movimenti(index_1).valuta <> data_valuta Then
                Exit For
            End If
            ' Distance between the movement's signed amount and the competence. The tolerance of
            ' 1,000,000 used below applies to it. Example: a movement of dare 250,000 (amount
            ' -250,000) against valore -249,500 gives 500.
            Dim loc_c As Long = Math.Abs(m_lista_movimenti(index_1).avere - m_lista_movimenti(index_1).dare - valore)
            mess_out = ""
            ' For the total, the description must match the sign. An addebito fits a total of 0 or
            ' less, and an accredito fits 0 or more.
            If l_tipo_ricerca = tipo_ricerca.globale Then
                'controllo che sia un movimento addebito o accredito sulla base del segno della variabile valore
                If (riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) And valore <= 0) OrElse
                   (riga_movimenti.Is_Accredito(m_lista_movimenti(index_1).descrizione) And valore >= 0) Then
                    If loc_c <= 1000000 Then
                        'se il movimento e' gia' rettificato con una rettifica ricalcolo diversa notifica warning
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze complessive " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"

                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.solo_creditori Then
                ' For creditor interest, an accredito description is accepted even when the amount
                ' is outside the tolerance, with a warning. A dare reversal is accepted only
                ' within tolerance and only for a negative valore.
                If (riga_movimenti.Is_storno_dare(m_lista_movimenti(index_1).descrizione) And valore < 0) OrElse
                    riga_movimenti.Is_Accredito(m_lista_movimenti(index_1).descrizione) Then
                    If loc_c <= 1000000 Then
                        'se il movimento e' gia' rettificato con una rettifica ricalcolo diversa notifica warning
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo agli interessi creditori " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"

                        End If
                    ElseIf riga_movimenti.Is_Accredito(m_lista_movimenti(index_1).descrizione) Then
                        ' Accepted despite the mismatch, so the movement's whole amount is
                        ' neutralised even though it differs from the competence.
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento con descrizione '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) &
                            "' relativo agli interessi creditori " & vbCr & vbLf & vbTab & "sebbene i valori in Dare/Avere siano discordanti dalla competenza"
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.tutti_debito Then
                If riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) OrElse
                    (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    If loc_c <= 1000000 Then
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze a debito (int. debitori, CMS, spese) " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.solo_debitori Then
                If riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) OrElse
                    (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    If loc_c <= 1000000 Then
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo agli interessi debitori ma la rettifica in ricalcolo è stata modificata perché diversa"

                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.solo_CMS Then
                If riga_movimenti.Is_CMS(m_lista_movimenti(index_1).descrizione) Or
                    (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    If loc_c <= 1000000 Then
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle CMS ma la rettifica in ricalcolo è stata modificata perché diversa"
                        End If
                    ElseIf riga_movimenti.Is_CMS(m_lista_movimenti(index_1).descrizione) Then
                        ' As with creditor interest, a movement described as CMS is accepted
                        ' outside the tolerance with a warning, while an avere reversal needs the
                        ' amount within tolerance.
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento con descrizione '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) &
                            "' relativo alle CMS " & vbCr & vbLf & vbTab & "sebbene i valori in Dare/Avere siano discordanti dalla competenza"
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.debito_no_spese Then
                If riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) Or
                    (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    If loc_c <= 1000000 Then
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze a debito (int. debitori, CMS) " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            ElseIf l_tipo_ricerca = tipo_ricerca.solo_spese Then
                If riga_movimenti.Is_spese_trimestrali(m_lista_movimenti(index_1).descrizione) Or
                    (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    If loc_c <= 1000000 Then
                        If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                            Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                            mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle spese complessive " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                        End If
                    Else
                        Continue For
                    End If
                Else
                    Continue For
                End If
            End If
            ' The old rettifica is removed from the scalare row and the new one added, so the
            ' scalare row changes only by the difference. Example: old 100,000 and new 250,000
            ' raise the row's rettifica_ricalcolo by 150,000.
            m_lista_scalare(loc_index_2).rettifica_ricalcolo -= m_lista_movimenti(index_1).rettifica_ricalcolo
            ' Cancels the movement's own amount and adds back subrettifica. Example: dare 250,000
            ' with subrettifica 0 gives rettifica_ricalcolo = 250,000.
            m_lista_movimenti(index_1).rettifica_ricalcolo = -(m_lista_movimenti(index_1).avere -
                                                                      m_lista_movimenti(index_1).dare) +
                                                                       subrettifica
            m_lista_scalare(loc_index_2).rettifica_ricalcolo += m_lista_movimenti(index_1).rettifica_ricalcolo
            ' data_operazione is ByRef and tells the caller which operation date the matched
            ' movement has.
            data_operazione = m_lista_movimenti(index_1).data
            'scrive nel file, se desiderato, la riga di log'
            If IsNothing(filewriter) = False And mess_out <> "" Then
                filewriter.WriteLine(mess_out)
            End If
            Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Like the search by description but led by the amount. The first movement on the date within
    ''' tolerance is taken whatever its description, with a warning when the description does not
    ''' fit. Failing that, it may adjust the closest movement instead, as described below.
    ''' </summary>
    Private Function Associa_movimento_per_valore(ByVal data_valuta As Date,
                                                  ByVal valore As Long,
                                                  ByVal subrettifica As Long,
                                                  ByVal l_tipo_ricerca As tipo_ricerca,
                                                  ByVal trimestre As dati_trimestre,
                                                  ByRef data_operazione As Date,
                                                  Optional ByVal trimestre_successivo As dati_trimestre = Nothing,
                                                  Optional ByVal filewriter As IO.StreamWriter = Nothing) As Boolean
        'ricerca, tra i movimenti con la valuta richiesta, del movimento con importo entro la tolleranza ammessa;
        'se non trovato e il trimestre (o il successivo) e' caricato per scalare, rettifica il movimento quantitativamente piu' vicino
        Dim index_1, loc_index_1, loc_index_2 As Integer
        ' Tracks the closest movement by amount distance, for the fallback used when no movement
        ' is within tolerance.
        Dim min_capacity As Long = Long.MaxValue
        Dim min_index As Integer = -1
        Dim mess_out As String = ""
        'trovo l'indice dell'ultimo movimento con valuta non successiva
        comparatore.data_confronto = data_valuta
        loc_index_1 = m_lista_movimenti.FindLastIndex(AddressOf comparatore.ValutaMovimentiNonSuccessiva)
        'trovo l'indice dell'ultima riga scalare con valuta non successiva
        loc_index_2 = m_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
        Dim loc_capacity As Long
        For index_1 = loc_index_1 To 0 Step -1
            'se la data e' differente esco e ritorno 'fallito'
            If m_lista_movimenti(index_1).valuta <> data_valuta Then
                Exit For
            End If
            loc_capacity = Math.Abs(m_lista_movimenti(index_1).avere - m_lista_movimenti(index_1).dare - valore)
            mess_out = ""
            ' Within tolerance the movement is always taken. The description checks below decide
            ' only whether a warning is logged; their empty branches are the cases that need none.
            If loc_capacity <= 1000000 Then
                If l_tipo_ricerca = tipo_ricerca.globale Then
                    'se il movimento e' gia' rettificato con una rettifica ricalcolo diversa notifica warning
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze complessive " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf (riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) And valore <= 0) OrElse
                           (riga_movimenti.Is_Accredito(m_lista_movimenti(index_1).descrizione) And valore >= 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "identificato il movimento relativo alle competenze complessive," & vbCr & vbLf & vbTab &
                        "ma la sua descrizione operazione risulta essere '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_creditori Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo agli interessi creditori " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf (riga_movimenti.Is_storno_dare(m_lista_movimenti(index_1).descrizione) And valore < 0) OrElse
                           riga_movimenti.Is_Accredito(m_lista_movimenti(index_1).descrizione) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "identificato il movimento relativo agli interessi creditori," & vbCr & vbLf & vbTab &
                        "ma la sua descrizione operazione risulta essere '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.tutti_debito Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze a debito (int. debitori, CMS, spese) " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) OrElse
                        (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze a debito (int. debitori, CMS, spese)," &
                            vbCr & vbLf & vbTab & "ma la sua descrizione operazione risulta essere '" &
                            riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_debitori Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo agli interessi debitori ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) OrElse
                        (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo agli interessi debitori," &
                            vbCr & vbLf & vbTab & "ma la sua descrizione operazione risulta essere '" &
                            riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_CMS Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle CMS ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf riga_movimenti.Is_CMS(m_lista_movimenti(index_1).descrizione) OrElse
                        (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "identificato il movimento relativo alle CMS," & vbCr & vbLf & vbTab &
                        "ma la sua descrizione operazione risulta essere '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.debito_no_spese Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle competenze a debito (int. debitori, CMS) " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf riga_movimenti.Is_Addebito(m_lista_movimenti(index_1).descrizione) OrElse
                        (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "identificato il movimento relativo alle competenze a debito (int. debitori, CMS)," & vbCr & vbLf & vbTab &
                        "ma la sua descrizione operazione risulta essere '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_spese Then
                    If Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo) > 0 AndAlso
                        Math.Abs(m_lista_movimenti(index_1).rettifica_ricalcolo - (-valore)) > 1000000 Then
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alle spese complessive " &
                            "ma la rettifica in ricalcolo è stata modificata perché diversa"
                    ElseIf riga_movimenti.Is_spese_trimestrali(m_lista_movimenti(index_1).descrizione) Or
                        (riga_movimenti.Is_storno_avere(m_lista_movimenti(index_1).descrizione) And valore > 0) Then
                    Else
                        mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                            "identificato il movimento relativo alla/e spesa/e," & vbCr & vbLf & vbTab &
                            "ma la sua descrizione operazione risulta essere '" & riga_movimenti.descrizione2stringa(m_lista_movimenti(index_1).descrizione) & "'"
                    End If
                End If
                ' Same rettifica update as in the search by description: the scalare row moves by
                ' the difference between old and new rettifica.
                m_lista_scalare(loc_index_2).rettifica_ricalcolo -= m_lista_movimenti(index_1).rettifica_ricalcolo
                m_lista_movimenti(index_1).rettifica_ricalcolo = -(m_lista_movimenti(index_1).avere -
                                                                          m_lista_movimenti(index_1).dare) +
                                                                           subrettifica
                m_lista_scalare(loc_index_2).rettifica_ricalcolo += m_lista_movimenti(index_1).rettifica_ricalcolo
                data_operazione = m_lista_movimenti(index_1).data
                'scrive nel file, se desiderato, la riga di log'
                If IsNothing(filewriter) = False And mess_out <> "" Then
                    filewriter.WriteLine(mess_out)
                End If
                Return True
            End If
            ' Movements outside the tolerance are remembered only if closer than any seen so far
            ' on this date.
            If loc_capacity < min_capacity Then
                min_capacity = loc_capacity
                min_index = index_1
            End If
        Next
        mess_out = ""
        ' The fallback applies only when this quarter, or the following consistent one, was
        ' entered as scalare. Otherwise no match means False.
        If (trimestre.tipo_inserimento = INS_SCALARE) Or
            (trimestre_successivo IsNot Nothing AndAlso
              trimestre_successivo.tipo_inserimento = INS_SCALARE) Then
            ' Needs at least one movement on that valuta; with none, min_index stays -1 and the
            ' search fails.
            If min_index > -1 Then
                If l_tipo_ricerca = tipo_ricerca.globale Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "le competenze hanno tutte la stessa valuta ed è stato rilevato un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                        vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_creditori Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "per gli interessi creditori è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                        vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.tutti_debito Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "per le competenze a debito (int. debitori, CMS, spese) è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                        vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_debitori Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                    "per gli interessi debitori è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                    vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_CMS Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                     "per le CMS è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                     vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.debito_no_spese Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "per le competenze a debito (int. debitori, CMS) è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                        vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                ElseIf l_tipo_ricerca = tipo_ricerca.solo_spese Then
                    mess_out = "ATTENZIONE nel trimestre " & trimestre.quarto.ToString & ", anno " & trimestre.anno.ToString & ": " &
                        "per la/e spesa/e è stato rilevato un un movimento compatibile inserito da conto scalare in questo trimestre o nel successivo;" &
                        vbCr & vbLf & vbTab & "è stata incrementata/decrementata la rettifica ricalcolo associata al movimento quantitativamente più vicino"
                End If
                ' Instead of cancelling the closest movement, its rettifica is shifted by the
                ' competence net of subrettifica, and the scalare row takes the same shift.
                ' Example: valore -30,000 and subrettifica 0 raise both by 30,000.
                m_lista_movimenti(min_index).rettifica_ricalcolo -= valore - subrettifica
                m_lista_scalare(loc_index_2).rettifica_ricalcolo -= valore - subrettifica
                data_operazione = m_lista_movimenti(min_index).data
                'scrive nel file, se desiderato, la riga di log'
                If IsNothing(filewriter) = False And mess_out <> "" Then
                    filewriter.WriteLine(mess_out)
                End If
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Carica i dati del conto, inclusi i trimestri, dal file aperto in lettura.
    ''' </summary>
    ''' <param name="FileReader">Stream in lettura da file</param>
    ''' <param name="versione">Versione del file da caricare</param>
    ''' <param name="numeric">Indica il separatore decimale usato per gli importi</param>
    ''' <param name="logFileWriter">Stream in scrittura per il file di log del caricamento</param>
    ''' <param name="row_index">Contatore del numero di riga attualmente letta nel file corrente.</param>
    ''' <returns>Vale True se il caricamento e' andato a buon fine, False in tutti gli altri casi</returns>
    ''' <remarks></remarks>
    Public Function Load(ByVal FileReader As IO.StreamReader,
                         ByVal versione As TIPO_VERSIONE_FILE,
                         ByVal numeric As Boolean,
                         Optional ByVal logFileWriter As IO.StreamWriter = Nothing,
                         Optional ByRef row_index As Long = 0) As Boolean
        Dim auxline As String
        Dim loc_trim As dati_trimestre
        Dim count_line As Integer
        Dim loc_trimestre_caricato As dati_trimestre
        Try
            'pulizia delle liste prima del caricamento'
            Me.Flush_lista_scalare()
            Me.Flush_lista_movimenti()
            Me.Flush_liste_costi()
            Me.Flush_lista_competenze_cartacee()
            For Each loc_trim In m_lista_trimestri
                If IsNothing(loc_trim) = False Then
                    loc_trim.Dispose()
                End If
            Next
            ' After disposing the instances, Array.Clear sets every slot to Nothing so no disposed
            ' quarter stays reachable.
            Array.Clear(m_lista_trimestri, 0, m_lista_trimestri.Length)
            'Flush delle liste dei binding sources'
            Me.FlushScalareBindingList()
            Me.FlushMovimentiBindingList()
            Me.FlushCostiBindingLists()
            Me.FlushCompetenzeCartaceeBindingList()
            m_anno_ultimo_aggiornamento = 0
            m_quarto_ultimo_aggiornamento = 0
            m_esito_ultimo_aggiornamento = False
            m_competenze_associate = False

            ' Lines before INIZIO_CONTO are skipped. The marker is matched after trimming and
            ' without case.
            Do
                auxline = FileReader.ReadLine
                row_index += 1
                ' A VB string compared with Nothing by = is also True for an empty line. A blank
                ' line before the marker is therefore treated like end of file.
                If auxline = Nothing Then
                    If IsNothing(logFileWriter) = False Then
                        logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                ", ATTENZIONE: sezione dati del conto non rilevata nel caricamento dei dati del conto complessivo")
                    End If
                    ' A file with no account section is not an error. The account stays empty and
                    ' True is returned after logging a warning.
                    Return True
                End If
                If String.Compare(auxline.Trim, "INIZIO_CONTO", True) = 0 Then
                    auxline = FileReader.ReadLine
                    row_index += 1
                    If auxline = Nothing Then
                        'errore grave
                        If IsNothing(logFileWriter) = False Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                    ", errore nel caricamento dei dati del conto complessivo: nome conto non trovato")
                        End If
                        Return False
                    End If
                    ' Name, creation date and ID must follow the marker on consecutive lines, in
                    ' that order. A missing or invalid one makes the load fail.
                    m_nome = Trim(auxline.ToString)
                    auxline = FileReader.ReadLine
                    row_index += 1
                    If auxline = Nothing Then
                        'errore grave
                        If IsNothing(logFileWriter) = False Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                    ", errore nel caricamento dei dati del conto complessivo: data creazione non trovata")
                        End If
                        Return False
                    End If
                    ' TryParse uses the current culture. It writes straight into m_data_creazione,
                    ' and on failure the method returns False at once.
                    If DateTime.TryParse(auxline, m_data_creazione) = False Then
                        'errore grave
                        If IsNothing(logFileWriter) = False Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                    ", errore nel caricamento dei dati del conto complessivo: data creazione non valida")
                        End If
                        Return False
                    End If
                    auxline = FileReader.ReadLine
                    row_index += 1
                    If auxline = Nothing Then
                        'errore grave
                        If IsNothing(logFileWriter) = False Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                    ", errore nel caricamento dei dati del conto complessivo: ID conto non trovato")
                        End If
                        Return False
                    End If
                    ' The ID is read as hexadecimal, matching what Save writes through IDstringa.
                    If ULong.TryParse(auxline, System.Globalization.NumberStyles.HexNumber, STILE_CULTURA, m_ID) = False Then
                        'errore grave
                        If IsNothing(logFileWriter) = False Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                    ", errore nel caricamento dei dati del conto complessivo: ID conto non valido")
                        End If
                        Return False
                    End If
                    'la nota del conto e' prevista solo dalle versioni piu' recenti del file
                    If versione < TIPO_VERSIONE_FILE.VERSIONE_2 Then
                        ' Files older than VERSIONE_2 have no note block, and the note is left
                        ' empty.
                        m_nota = ""
                    Else
                        auxline = FileReader.ReadLine
                        row_index += 1
                        If auxline = Nothing OrElse String.Compare(auxline.Trim, "INIZIO_NOTA_CONTO", True) <> 0 Then
                            If IsNothing(logFileWriter) = False Then
                                logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                        ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'INIZIO_NOTA_CONTO'")
                            End If
                            Return False
                        Else
                            m_nota = ""
                            count_line = 0
                            Do
                                auxline = FileReader.ReadLine
                                row_index += 1
                                ' An empty line also compares equal to Nothing here. Up to 100
                                ' such lines in a row are taken as blank note lines; this is also
                                ' how an empty note, saved as one empty line, loads. Since
                                ' ReadLine keeps returning Nothing at end of file, the counter is
                                ' what turns a missing FINE_NOTA_CONTO into an error.
                                If auxline = Nothing Then
                                    count_line += 1
                                    If count_line <= 100 Then
                                        GoTo non_multiline_nota_conto
                                    End If

                                    If IsNothing(logFileWriter) = False Then
                                        logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                            ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'FINE_NOTA_CONTO'")
                                    End If
                                    Return False
                                Else
                                    If String.Compare(auxline.Trim, "FINE_NOTA_CONTO", True) = 0 Then
                                        Exit Do
                                    Else
                                        ' Any real text line resets the run of empty lines.
                                        count_line = 0
                                    End If
                                End If
non_multiline_nota_conto:
                                If String.IsNullOrEmpty(m_nota) = True Then
                                    m_nota = auxline
                                Else
                                    ' Note lines are joined with CR LF. A note saved across
                                    ' several lines therefore loads back as one multi-line string.
                                    m_nota = m_nota & vbCr & vbLf & auxline
                                End If

                            Loop
                        End If
                    End If
                    ' After the header, only FINE_CONTO or complete INIZIO_TRIMESTRE blocks may
                    ' follow. An empty line here counts as a missing FINE_CONTO.
                    Do
                        auxline = FileReader.ReadLine
                        row_index += 1
                        If auxline = Nothing Then
                            'errore grave
                            If IsNothing(logFileWriter) = False Then
                                logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                        ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'FINE_CONTO'")
                            End If
                            Return False
                        Else
                            If String.Compare(auxline.Trim, "FINE_CONTO", True) = 0 Then
                                'fine normale del conto'
                                Exit Do
                            ElseIf String.Compare(auxline.Trim, "INIZIO_TRIMESTRE", True) = 0 Then
                                'lavoro sul trimestre'
                                loc_trimestre_caricato = New dati_trimestre(2000, 1)
                                ' The quarter is built with fixed constructor arguments and then
                                ' filled by its own Load, which reads up to its data end. The slot
                                ' is chosen from the anno and quarto it has after loading.
                                If loc_trimestre_caricato.Load(FileReader, versione, numeric, logFileWriter, row_index) = False Then
                                    If IsNothing(logFileWriter) = False Then
                                        logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                                ", ATTENZIONE: saltato intero trimestre nel caricamento dei dati del conto complessivo")
                                    End If
                                    'provvedo allo skip del trimestre'
                                    Do
                                        ' A quarter that fails to load is skipped up to its
                                        ' FINE_TRIMESTRE, and the rest of the file still loads.
                                        ' Only a missing end marker aborts.
                                        auxline = FileReader.ReadLine
                                        row_index += 1
                                        If auxline = Nothing Then
                                            'errore grave'
                                            If IsNothing(logFileWriter) = False Then
                                                logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                                        ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'FINE_TRIMESTRE'")
                                            End If
                                            Return False
                                        End If
                                    Loop While String.Compare(auxline.Trim, "FINE_TRIMESTRE", True) <> 0
                                Else
                                    'aggiungo il trimestre al conto, eliminando l'istanza eventualmente gia' caricata'
                                    If IsNothing(m_lista_trimestri(loc_trimestre_caricato.anno - ANNO_OFFSET, loc_trimestre_caricato.quarto - 1)) = False Then
                                        ' If the file contains the same quarter twice, the later
                                        ' block wins and the earlier instance is disposed.
                                        m_lista_trimestri(loc_trimestre_caricato.anno - ANNO_OFFSET, loc_trimestre_caricato.quarto - 1).Dispose()
                                    End If
                                    m_lista_trimestri(loc_trimestre_caricato.anno - ANNO_OFFSET, loc_trimestre_caricato.quarto - 1) = loc_trimestre_caricato
                                    loc_trimestre_caricato = Nothing
                                    ' After a successful quarter load, the very next line must be
                                    ' FINE_TRIMESTRE.
                                    auxline = FileReader.ReadLine
                                    row_index += 1
                                    If auxline = Nothing OrElse String.Compare(auxline.Trim, "FINE_TRIMESTRE", True) <> 0 Then
                                        'errore grave'
                                        If IsNothing(logFileWriter) = False Then
                                            logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                                    ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'FINE_TRIMESTRE'")
                                        End If
                                        Return False
                                    End If
                                End If
                            Else
                                'errore grave'
                                If IsNothing(logFileWriter) = False Then
                                    logFileWriter.WriteLine("Riga " & row_index.ToString &
                                                            ", errore nel caricamento dei dati del conto complessivo: non trovato TAG 'INIZIO_TRIMESTRE'")
                                End If
                                Return False

                            End If
                        End If

                    Loop
                    ' One account section is read per call. Once FINE_CONTO is reached, the outer
                    ' search loop ends and the reader is left after it.
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            ' Any exception ends the load with False. Quarters already placed stay in the array,
            ' and no completed update is recorded.
            If IsNothing(logFileWriter) = False Then
                logFileWriter.WriteLine("Riga " & row_index.ToString &
                                        ", errore di runtime nel caricamento dei dati del conto complessivo")
            End If
            Return False

        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes the layout Load expects: markers, name, creation date, hexadecimal ID and note block,
    ''' then one INIZIO_TRIMESTRE/FINE_TRIMESTRE block per allocated quarter, then FINE_CONTO.
    ''' Update results and account lists are not written. A reload therefore needs AggiornaConto
    ''' again.
    ''' </summary>
    Public Function Save(ByVal fileWriter As IO.StreamWriter, ByVal numeric As Boolean) As Boolean
        Dim loc_trim As dati_trimestre
        Try
            fileWriter.WriteLine("INIZIO_CONTO")
            fileWriter.WriteLine(m_nome)
            ' The date is written with DTFI.ShortDatePattern, and Load reads it back with
            ' DateTime.TryParse.
            fileWriter.WriteLine(m_data_creazione.ToString(DTFI.ShortDatePattern))
            fileWriter.WriteLine(Me.IDstringa)
            'salvataggio della nota
            fileWriter.WriteLine("INIZIO_NOTA_CONTO")
            ' The note is written as is. Embedded line breaks become separate lines, which Load
            ' joins back, and an empty note becomes one empty line.
            fileWriter.WriteLine(m_nota)
            fileWriter.WriteLine("FINE_NOTA_CONTO")
            'salvataggio dei trimestri'
            For Each loc_trim In m_lista_trimestri
                ' Quarters are written in array order, which is chronological. Empty slots are
                ' skipped.
                If IsNothing(loc_trim) = False Then
                    fileWriter.WriteLine("INIZIO_TRIMESTRE")
                    If loc_trim.Save(fileWriter, numeric) = False Then
                        ' A failing quarter stops the save with False, and lines already written
                        ' stay in the stream.
                        Return False
                    End If
                    fileWriter.WriteLine("FINE_TRIMESTRE")
                End If
            Next
            fileWriter.WriteLine("FINE_CONTO")
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Carica nel conto la sequenza di movimenti letta dal file, nell'ordine in cui essi si succedono,
    ''' assegnando ciascun movimento al trimestre solare corrispondente alla data operazione.
    ''' </summary>
    ''' <param name="FileReader">Reader del file dei movimenti da caricare.</param>
    ''' <param name="numeric">Parametro di formattazione per la lettura del file.</param>
    ''' <param name="dispose_trimestri">Specificarlo a true nel caso si desideri effettuare
    ''' un'eliminazione di tutte le entita' relative ai trimestri in lista trimestri</param>
    ''' <param name="logFileWriter">Se diverso da Nothing, stream in scrittura del file di log errori/eccezioni.</param>
    ''' <returns>True se l'operazione e' avvenuta con successo, False altrimenti.</returns>
    ''' <remarks></remarks>
    Public Function Load_sequenza_movimenti(ByVal FileReader As IO.StreamReader,
                                            ByVal numeric As Boolean,
                                            ByVal dispose_trimestri As Boolean,
                                            Optional ByVal logFileWriter As IO.StreamWriter = Nothing) As Boolean
        ' Reads one movement per line and places it in the solar quarter of its operation date,
        ' creating quarters as needed. Unreadable lines are logged and skipped. Account lists and
        ' update state are reset first; existing quarters are kept unless dispose_trimestri is
        ' True.
        Dim anno As Integer
        Dim last_trovato_message As String = ""
        Dim auxline As String
        Dim stagione As Byte
        Dim traduzione_ok As Boolean
        Dim movimento As riga_movimenti
        Dim readed_lines As Long = 0
        'contatore del numero di movimenti inseriti per trimestre'
        Dim posizione_cm_trim(200, 3) As Integer
        Dim tmp_eq_res As Byte
        ' Per-quarter position counters start at 0, so the first movement read for a quarter gets
        ' position 1.
        For i_anno As Integer = 0 To 200
            For i_stagione As Integer = 0 To 3
                posizione_cm_trim(i_anno, i_stagione) = 0
            Next
        Next
        Dim loc_trimestre As dati_trimestre
        Try
            'pulizia delle liste prima del caricamento'
            Me.Flush_lista_scalare()
            Me.Flush_lista_movimenti()
            Me.Flush_liste_costi()
            Me.Flush_lista_competenze_cartacee()
            ' With dispose_trimestri False, existing quarters are kept and the new movements are
            ' added to them.
            If dispose_trimestri Then
                For Each loc_trimestre In m_lista_trimestri
                    If IsNothing(loc_trimestre) = False Then
                        loc_trimestre.Dispose()
                    End If
                Next
                Array.Clear(m_lista_trimestri, 0, m_lista_trimestri.Length)
            End If
            'Flush delle liste dei binding sources'
            Me.FlushScalareBindingList()
            Me.FlushMovimentiBindingList()
            Me.FlushCostiBindingLists()
            Me.FlushCompetenzeCartaceeBindingList()
            m_anno_ultimo_aggiornamento = 0
            m_quarto_ultimo_aggiornamento = 0
            m_esito_ultimo_aggiornamento = False
            m_competenze_associate = False
            ' The note is overwritten with a fixed text that records how the account was loaded.
            m_nota = "Caricamento da sequenza movimenti"
            Do
                auxline = FileReader.ReadLine
                readed_lines += 1
                ' Only end of file ends the read. The check below skips empty lines and lines
                ' made of tabs.
                If auxline Is Nothing Then
                    'fine del file'
                    Exit Do
                End If
                ' Trim(ControlChars.Tab) strips only tabs, so a line of spaces is not skipped here
                ' and goes to the parser.
                If String.IsNullOrEmpty(auxline.Trim(ControlChars.Tab)) Then
                    Continue Do
                End If
                movimento = New riga_movimenti
                ' Each line is tried first as lire and then as euro. tmp_eq_res records which
                ' reading succeeded (0 for lire, 1 for euro) and is passed to Aggiungi_movimento.
                traduzione_ok = movimento.load_in_sequenza(auxline, VALUTA_LIRE, last_trovato_message)
                tmp_eq_res = 0
                If traduzione_ok = False Then
                    movimento = Nothing
                    movimento = New riga_movimenti
                    'secondo tentativo di lettura
                    traduzione_ok = movimento.load_in_sequenza(auxline, VALUTA_EURO, last_trovato_message)
                    tmp_eq_res = 1
                End If
                If traduzione_ok = False Then
                    'riga non interpretabile: la segnalo e proseguo'
                    If IsNothing(logFileWriter) = False And readed_lines > 1 Then
                        ' Failures on the first line read are not logged.
                        logFileWriter.WriteLine("Riga " & readed_lines.ToString & ": " & last_trovato_message)
                    End If
                    movimento = Nothing
                Else
                    ' The quarter comes from the movement's operation date (movimento.data), not
                    ' from its valuta.
                    Call dati_trimestre.trova_trimestre_solare(movimento.data,
                                                              anno, stagione)
                    If IsNothing(m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1)) = True Then
                        m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1) = New dati_trimestre(anno, stagione)
                    End If
                    ' Positions follow file order within each quarter, starting at 1.
                    posizione_cm_trim(anno - ANNO_OFFSET, stagione - 1) += 1
                    movimento.posizione = posizione_cm_trim(anno - ANNO_OFFSET, stagione - 1)
                    m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1).Aggiungi_movimento(movimento, tmp_eq_res)
                    movimento = Nothing
                End If
            Loop
            Return True
        Catch ex As Exception
            If IsNothing(logFileWriter) = False Then
                logFileWriter.WriteLine("Riga " & readed_lines.ToString &
                                        ": errore di runtime nel caricamento della lista movimenti nel conto complessivo")
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Carica nel conto le sezioni di interessi creditori, interessi debitori, CMS e competenze cartacee lette dal file,
    ''' assegnando ciascuna riga al trimestre solare corrispondente. Al termine completa le competenze cartacee
    ''' di ogni trimestre con le righe mancanti.
    ''' </summary>
    ''' <param name="FileReader">Reader del file delle competenze da caricare.</param>
    ''' <param name="numeric">Parametro di formattazione per la lettura del file.</param>
    ''' <param name="dispose_trimestri">Specificarlo a true nel caso si desideri effettuare
    ''' un'eliminazione di tutte le entita' relative ai trimestri in lista trimestri</param>
    ''' <param name="logFileWriter">Se diverso da Nothing, stream in scrittura del file di log errori/eccezioni.</param>
    ''' <returns>True se l'operazione e' avvenuta con successo, False altrimenti.</returns>
    ''' <remarks></remarks>
    Public Function Load_sequenza_competenze(ByVal FileReader As IO.StreamReader,
                                             ByVal numeric As Boolean,
                                             ByVal dispose_trimestri As Boolean,
                                             Optional ByVal logFileWriter As IO.StreamWriter = Nothing) As Boolean
        ' Reads four tagged sections in a fixed order: creditor interest, debtor interest, CMS,
        ' and paper competences. Each row goes to the solar quarter of its date, and quarters are
        ' created when missing. At the end, every allocated quarter's paper list gets a zero row
        ' for each expected competence missing at its position.
        Dim anno As Integer
        Dim stagione As Byte
        Dim last_trovato_message As String = ""
        Dim auxline As String
        Dim traduzione_ok As Boolean
        Dim movimento As riga_movimenti
        Dim competenza As riga_condizioni_competenza
        Dim readed_lines As Long = 0
        'contatore del numero di competenze cartacee inserite per trimestre'
        Dim posizione_cm_trim(200, 3) As Integer
        Dim begin_message, end_message As String
        Dim type_competenza As tipo_competenza
        Dim type_spesa As Byte
        For i_anno As Integer = 0 To 200
            For i_stagione As Integer = 0 To 3
                posizione_cm_trim(i_anno, i_stagione) = 0
            Next
        Next
        Dim loc_trimestre As dati_trimestre
        Dim iter_for_1, iter_no_while As Integer
        Dim plist_costi As Array
        Dim pcomp_list As List(Of riga_movimenti)
        Dim ptrimestre As dati_trimestre
        Dim iter_inserimenti As Integer
        Dim comp_cartacea_result As tipo_operazione
        Dim comp_cartacea_default_rimessa As tipo_rimessa
        Try
            'pulizia delle liste prima del caricamento'
            Me.Flush_lista_scalare()
            Me.Flush_lista_movimenti()
            Me.Flush_liste_costi()
            Me.Flush_lista_competenze_cartacee()
            If dispose_trimestri Then
                For Each loc_trimestre In m_lista_trimestri
                    If IsNothing(loc_trimestre) = False Then
                        loc_trimestre.Dispose()
                    End If
                Next
                Array.Clear(m_lista_trimestri, 0, m_lista_trimestri.Length)
            End If
            'Flush delle liste dei binding sources'
            Me.FlushScalareBindingList()
            Me.FlushMovimentiBindingList()
            Me.FlushCostiBindingLists()
            Me.FlushCompetenzeCartaceeBindingList()
            m_anno_ultimo_aggiornamento = 0
            m_quarto_ultimo_aggiornamento = 0
            m_esito_ultimo_aggiornamento = False
            m_competenze_associate = False
            m_nota = "Caricamento da sequenza competenze"
            ' Sections are searched in this order only. A section placed earlier in the file than
            ' a previous one is not found, because the reader never goes back.
            For iter_for_1 = 1 To 4
                Select Case iter_for_1
                    Case 1
                        begin_message = "INIZIO_INTERESSI_CREDITORI"
                        end_message = "FINE_INTERESSI_CREDITORI"
                        type_competenza = tipo_competenza.tasso_credito
                    Case 2
                        begin_message = "INIZIO_INTERESSI_DEBITORI"
                        end_message = "FINE_INTERESSI_DEBITORI"
                        type_competenza = tipo_competenza.tasso_debito
                    Case 3
                        begin_message = "INIZIO_CMS"
                        end_message = "FINE_CMS"
                        type_competenza = tipo_competenza.CMS
                    Case Else
                        begin_message = "INIZIO_COMPETENZE_CARTACEE"
                        end_message = "FINE_COMPETENZE_CARTACEE"
                        type_competenza = -1
                End Select
                Do
                    ' If a begin tag is missing, this search reads to end of file. The following
                    ' section reads then get Nothing at once and load nothing.
                    auxline = FileReader.ReadLine
                    readed_lines += 1
                    ' The search for the begin tag also ends at end of file.
                    ' Reading of the section then starts right after it.
                    If auxline Is Nothing OrElse String.Compare(auxline.Trim, begin_message, True) = 0 Then Exit Do
                Loop
                ' iter_no_while counts lines within the section. Parse errors on its first line
                ' are not logged.
                iter_no_while = 0
                Do
                    auxline = FileReader.ReadLine
                    readed_lines += 1
                    iter_no_while += 1
                    ' End of file ends the section. Empty lines and lines made of tabs are
                    ' skipped.
                    If auxline Is Nothing OrElse String.Compare(auxline.Trim, end_message, True) = 0 Then
                        Exit Do
                    End If
                    If String.IsNullOrEmpty(auxline.Trim(ControlChars.Tab)) Then
                        Continue Do
                    End If
                    ' The first three sections hold rate conditions, parsed into
                    ' riga_condizioni_competenza with their type. The fourth holds paper
                    ' competence rows, parsed into riga_movimenti.
                    If iter_for_1 <> 4 Then
                        competenza = New riga_condizioni_competenza
                        ' Tried as lire first, then as euro. type_spesa records which reading
                        ' worked (0 or 1) and is passed to Aggiungi_riga_competenza.
                        traduzione_ok = competenza.load_in_sequenza(auxline, VALUTA_LIRE, type_competenza, numeric, last_trovato_message)
                        type_spesa = 0
                        If traduzione_ok = False Then
                            competenza = Nothing
                            competenza = New riga_condizioni_competenza
                            'secondo tentativo di lettura'
                            traduzione_ok = competenza.load_in_sequenza(auxline, VALUTA_EURO, type_competenza, numeric, last_trovato_message)
                            type_spesa = 1
                        End If
                        If traduzione_ok = False Then
                            'riga non interpretabile: la segnalo e proseguo'
                            If IsNothing(logFileWriter) = False And iter_no_while > 1 Then
                                logFileWriter.WriteLine("Riga " & readed_lines.ToString & ": " & last_trovato_message)
                            End If
                            competenza = Nothing
                        Else
                            Call dati_trimestre.trova_trimestre_solare(competenza.decorrenza,
                                                                      anno, stagione)
                            If IsNothing(m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1)) = True Then
                                m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1) = New dati_trimestre(anno, stagione)
                            End If
                            ' For a row whose limite is Long.MaxValue, type_spesa is taken from
                            ' the target quarter's tipo_valuta instead of from the parse attempt.
                            If competenza.limite = Long.MaxValue Then
                                type_spesa = m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1).tipo_valuta
                            End If
                            m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1).Aggiungi_riga_competenza(competenza, type_spesa)
                            competenza = Nothing
                        End If
                    Else
                        movimento = New riga_movimenti
                        traduzione_ok = movimento.load_in_sequenza_cartacea(auxline, VALUTA_LIRE, last_trovato_message)
                        type_spesa = 0
                        If traduzione_ok = False Then
                            movimento = Nothing
                            movimento = New riga_movimenti
                            'secondo tentativo di lettura'
                            traduzione_ok = movimento.load_in_sequenza_cartacea(auxline, VALUTA_EURO, last_trovato_message)
                            type_spesa = 1
                        End If
                        If traduzione_ok = False Then
                            'riga non interpretabile: la segnalo e proseguo'
                            If IsNothing(logFileWriter) = False And iter_no_while > 1 Then
                                logFileWriter.WriteLine("Riga " & readed_lines.ToString & ": " & last_trovato_message)
                            End If
                            movimento = Nothing
                        Else
                            ' Paper competences are assigned by valuta, while rate conditions are
                            ' assigned by decorrenza.
                            Call dati_trimestre.trova_trimestre_solare(movimento.valuta,
                                                                      anno, stagione)
                            If IsNothing(m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1)) = True Then
                                m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1) = New dati_trimestre(anno, stagione)
                            End If
                            ' Unlike the movement loader, these positions start at 0. The counter
                            ' is passed before being incremented, and True is passed as the fourth
                            ' argument.
                            m_lista_trimestri(anno - ANNO_OFFSET, stagione - 1).Aggiungi_riga_cartacea(movimento, type_spesa, True,
                                                                                                posizione_cm_trim(anno - ANNO_OFFSET, stagione - 1))
                            posizione_cm_trim(anno - ANNO_OFFSET, stagione - 1) += 1
                            movimento = Nothing
                        End If
                    End If
                Loop
                'al termine delle competenze cartacee completo ogni trimestre con le righe mancanti'
                If iter_for_1 = 4 Then
                    ' The values of tipo_competenza serve as expected row indices: the row at
                    ' index i must match competenza2tipo_operazione(i), or be a reversal of the
                    ' matching sign.
                    plist_costi = System.Enum.GetValues(GetType(tipo_competenza))
                    For Each ptrimestre In Me.get_trimestri_allocati
                        pcomp_list = ptrimestre.lista_competenze_cartacee
                        ' A quarter with no paper list is treated as an empty one, so every
                        ' expected row gets added.
                        If IsNothing(pcomp_list) = True Then pcomp_list = New List(Of riga_movimenti)
                        For iter_inserimenti = plist_costi.GetLowerBound(0) To plist_costi.GetUpperBound(0)
                            ' A row is added when the list is too short for index i, or when the
                            ' row at i is neither the expected competence nor an avere reversal
                            ' with avere >= dare, nor a dare reversal with avere <= dare.
                            If pcomp_list.Count - 1 < iter_inserimenti OrElse
                                    (Not (pcomp_list(iter_inserimenti).descrizione =
                                          riga_condizioni_competenza.competenza2tipo_operazione(iter_inserimenti) Or
                                          (riga_movimenti.Is_storno_avere(pcomp_list(iter_inserimenti).descrizione) And pcomp_list(iter_inserimenti).avere >=
                                                                                                      pcomp_list(iter_inserimenti).dare) Or
                                          (riga_movimenti.Is_storno_dare(pcomp_list(iter_inserimenti).descrizione) And pcomp_list(iter_inserimenti).avere <=
                                                                                                     pcomp_list(iter_inserimenti).dare))) Then
                                comp_cartacea_result = riga_condizioni_competenza.competenza2tipo_operazione(iter_inserimenti)
                                ' The creditor-interest row gets rimessa saldo_neg_extra, and
                                ' every other added row gets mai.
                                If comp_cartacea_result = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) Then
                                    comp_cartacea_default_rimessa = tipo_rimessa.saldo_neg_extra
                                Else
                                    comp_cartacea_default_rimessa = tipo_rimessa.mai
                                End If
                                movimento = New riga_movimenti
                                ' The added row has zero amounts, the quarter's solar end date as
                                ' both dates, and a note saying it was missing. It is inserted at
                                ' index i and the list reference is refreshed, so later indices
                                ' are checked against the updated list.
                                movimento.SetAllData(dati_trimestre.data_fine_solare(ptrimestre.anno, ptrimestre.quarto),
                                                               dati_trimestre.data_fine_solare(ptrimestre.anno, ptrimestre.quarto), 0, 0,
                                                               comp_cartacea_result, comp_cartacea_default_rimessa, 0, 0, New Date(0),
                                                               riga_condizioni_competenza.competenza2stringa(iter_inserimenti),
                                                               "Riga mancante nel caricamento dei dati")
                                'aggiungo al trimestre il movimento appena inizializzato'
                                ptrimestre.Aggiungi_riga_cartacea(movimento, ptrimestre.tipo_valuta, False, iter_inserimenti)
                                'aggiorno il riferimento alla lista dopo il nuovo movimento aggiunto'
                                pcomp_list = ptrimestre.lista_competenze_cartacee
                                movimento = Nothing
                            End If
                        Next
                    Next
                End If
            Next
            Return True
        Catch ex As Exception
            If IsNothing(logFileWriter) = False Then
                logFileWriter.WriteLine("Riga " & readed_lines.ToString &
                                        ": errore di runtime nel caricamento della lista competenze nel conto complessivo")
            End If
            Return False
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Tells Associa_movimento_per_descrizione and Associa_movimento_per_valore which descriptions
    ''' fit the competence being matched. globale is the whole total, tutti_debito all debit rows,
    ''' debito_no_spese debtor interest plus CMS, and the solo_ values a single category.
    ''' </summary>
    Private Enum tipo_ricerca As Integer
        globale = 0
        solo_creditori = 1
        tutti_debito = 2
        solo_debitori = 3
        solo_CMS = 4
        debito_no_spese = 5
        solo_spese = 6
    End Enum


    ''' <summary>
    ''' Ricostruisce il conto storico complessivo (in euro) dai trimestri non vuoti fino al trimestre (anno, quarto):
    ''' movimenti, scalare, postergati, date disponibilita', consistenza dei trimestri, ultimo trimestre aggiornato,
    ''' saldo finale e liste di costi e competenze cartacee.
    ''' </summary>
    ''' <param name="controlla_licenza">Se True l'aggiornamento e' subordinato alla validazione della licenza</param>
    ''' <param name="silent">Se True non mostra messaggi; le domande prendono la risposta che non blocca</param>
    ''' <returns>True se l'aggiornamento e' andato a buon fine</returns>
    ''' <remarks></remarks>
    Public Function AggiornaConto(ByVal anno As Integer, ByVal quarto As Byte, ByVal controlla_licenza As Boolean, ByVal silent As Boolean) As Boolean
        If disposed Then
            Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_conto.AggiornaConto(): This object has been disposed.")
        End If
        ' Non-empty quarters up to (anno, quarto), in time order. Only these take part in the
        ' rebuild.
        Dim loc_trimestri As New List(Of dati_trimestre)
        Dim ptr_trimestre, ptr_successivo As dati_trimestre
        Dim loc_lista_movimenti As List(Of riga_movimenti)
        Dim loc_lista_scalare As List(Of riga_scalare)
        Dim ptr_riga_movimento As riga_movimenti
        Dim ptr_riga_scalare As riga_scalare
        Dim loc_i, loc_indice, offset_posizione, offset_precedente As Integer
        Dim msg_1, msg_2, msg_3, msg_4 As Integer
        Dim postergati, saldo_fine, saldo_successivi As Long
        Dim data_fine As Date
        Dim chiuso As Boolean = False
        Dim loc_errore As String = ""

        'verifica della licenza prima di toccare qualsiasi dato
        If controlla_licenza Then
            ' A failed licence check returns before any account data is changed.
            Dim l_messaggio As String = ""
            If Not funzioni_generali.Licenza_valida(l_messaggio) Then
                If Not silent Then MsgBox(MSG0x0A0C & l_messaggio, MsgBoxStyle.Critical, MSG0x0000)
                Return False
            End If
        End If

        'trimestri allocati e non vuoti fino a (anno, quarto), in ordine temporale; le celle possono contenere
        'trimestri gia' distrutti, che risultano vuoti
        For loc_indice = 0 To (anno - ANNO_OFFSET) * 4 + quarto - 1
            ' Flat index i maps to slot (i \ 4, i Mod 4). For quarter 3 of year index 5, the last
            ' index is 5 × 4 + 3 - 1 = 22, which is slot (5, 2).
            ptr_trimestre = m_lista_trimestri(loc_indice \ 4, loc_indice Mod 4)
            If IsNothing(ptr_trimestre) = False AndAlso ptr_trimestre.IsEmpty = False Then loc_trimestri.Add(ptr_trimestre)
        Next
        ' With nothing to process, the method returns False and the previous update state is left
        ' as it was.
        If loc_trimestri.Count = 0 Then
            If Not silent Then MsgBox(MSG0x0A09, MsgBoxStyle.Exclamation, MSG0x0000)
            Return False
        End If
        'trimestri vuoti o mancanti tra il primo e l'ultimo
        If (loc_trimestri(loc_trimestri.Count - 1).anno - loc_trimestri(0).anno) * 4 + loc_trimestri(loc_trimestri.Count - 1).quarto -
            loc_trimestri(0).quarto + 1 > loc_trimestri.Count AndAlso silent = False Then
            ' Compares the span from first to last quarter with the number found. First quarter 2
            ' of one year and last quarter 3 of the next span 1 × 4 + 3 - 2 + 1 = 6 quarters;
            ' finding only 4 asks whether to go on. In silent mode the question is skipped and the
            ' update goes ahead.
            If MsgBox(MSG0x0A0D, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.No Then Return False
        End If

        ' From here on the account lists are rebuilt. Any early return leaves
        ' m_esito_ultimo_aggiornamento False, so the account reads as not updated.
        Try
            Abilita_cursore_attesa()
            m_esito_ultimo_aggiornamento = False
            m_competenze_associate = False
            m_rettifiche_modificate = False
            ' Every consistency flag is cleared. Only quarters processed in this run get a flag
            ' set again.
            Array.Clear(m_lista_trimestri_consistenti, 0, m_lista_trimestri_consistenti.Length)
            Flush_lista_scalare()
            Flush_lista_movimenti()
            Flush_liste_costi()
            Flush_lista_competenze_cartacee()
            FlushScalareBindingList()
            FlushMovimentiBindingList()
            FlushCostiBindingLists()
            FlushCompetenzeCartaceeBindingList()
            ' The movement position counter runs across all quarters of this update.
            offset_posizione = 0
            msg_1 = 0
            msg_2 = 0
            msg_3 = 0
            msg_4 = 0

            ' Quarters are processed in time order, because each scalare quarter computes its
            ' changes against the balance left by the quarters before it.
            For loc_i = 0 To loc_trimestri.Count - 1
                ptr_trimestre = loc_trimestri(loc_i)
                data_fine = dati_trimestre.data_fine_solare(ptr_trimestre.anno, ptr_trimestre.quarto)
                If ptr_trimestre.tipo_inserimento = INS_MOVIMENTI Then
                    '----- TRIMESTRE PER MOVIMENTI: i movimenti entrano nel conto (in euro) e la scalare ne deriva -----
                    dati_trimestre.AggiornaDataDisponibilità(ptr_trimestre.lista_movimenti, ptr_trimestre)
                    ' Movimenti quarter: its movements, converted to euro, join the account list.
                    ' The whole scalare is then rebuilt from all movements so far.
                    For Each ptr_riga_movimento In ptr_trimestre.lista_movimenti
                        m_lista_movimenti.Add(ptr_riga_movimento.Clone)
                        If ptr_trimestre.tipo_valuta = VALUTA_LIRE Then riga_movimenti.Converti_Lira2Euro(m_lista_movimenti(m_lista_movimenti.Count - 1))
                    Next
                    If AggiornaScalareDaMovimenti() = False Then
                        loc_errore = MSG0x0A08
                        Exit For
                    End If
                    ' Each quarter is given the account lists as they stand after its own data was
                    ' added.
                    If ptr_trimestre.CommittDaContoAggiornato(m_lista_movimenti, m_lista_scalare) = False Then
                        loc_errore = MSG0x0A07
                        Exit For
                    End If
                Else
                    '----- TRIMESTRE PER SCALARE: le righe entrano nella scalare e generano i movimenti -----
                    loc_lista_scalare = New List(Of riga_scalare)
                    ' Scalare quarter: rows are cloned and converted so that the quarter's stored
                    ' data is never altered.
                    For Each ptr_riga_scalare In ptr_trimestre.lista_scalare
                        loc_lista_scalare.Add(ptr_riga_scalare.Clone)
                    Next
                    If ptr_trimestre.tipo_valuta = VALUTA_LIRE Then riga_scalare.Converti_Lira2Euro(loc_lista_scalare)
                    ' The rows must be inserted in valuta order, because each insertion computes
                    ' its change against the row before it.
                    loc_lista_scalare.Sort(AddressOf comparatore.ComparaScalareByDataValuta)
                    loc_lista_movimenti = New List(Of riga_movimenti)
                    ' Position counter value before this quarter's movements, handed to
                    ' CommittDaContoAggiornato along with the movements generated for this
                    ' quarter.
                    offset_precedente = offset_posizione
                    ' Each scalare row is merged into the account scalare and may generate a
                    ' movement in both loc_lista_movimenti and m_lista_movimenti.
                    For Each ptr_riga_scalare In loc_lista_scalare
                        inserisci_riga_scalare(ptr_riga_scalare, loc_lista_movimenti, ptr_trimestre.data_default_operazione_scalare(ptr_riga_scalare.valuta),
                                               ptr_trimestre.tipo_rettifiche_coincidenti, ptr_trimestre.tipo_rimessa_scalare, offset_posizione)
                    Next

                    '----- POSTERGATI DEL TRIMESTRE SCALARE -----
                    postergati = ptr_trimestre.postergati_scalare
                    ' Postergati are converted to euro. Zero postergati need no further handling.
                    If ptr_trimestre.tipo_valuta = VALUTA_LIRE Then riga_scalare.Converti_Lira2Euro(postergati)
                    If postergati <> 0 Then
                        'saldo a fine trimestre e variazione gia' portata da valute successive inserite in precedenza
                        comparatore.data_confronto = data_fine
                        ' Running balance at the quarter end, or 0 when no row precedes it.
                        loc_indice = m_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
                        saldo_fine = 0
                        If loc_indice >= 0 Then saldo_fine = m_lista_scalare(loc_indice).saldi
                        saldo_successivi = 0
                        ' Change already carried by rows dated after the quarter end that are
                        ' already present in the account scalare. Example: 1,000,000 at the
                        ' quarter end and 1,200,000 in the last row give 200,000.
                        If m_lista_scalare.Count > 0 Then saldo_successivi = m_lista_scalare(m_lista_scalare.Count - 1).saldi - saldo_fine
                        If saldo_successivi <> 0 Then
                            ' That part of the postergati is already in the account, so it is
                            ' removed. Example: 500,000 less 200,000 leaves 300,000.
                            postergati -= saldo_successivi
                            msg_4 += 1
                        End If
                        ' Only a remainder above 100,000 in absolute value is dealt with; smaller
                        ' amounts are dropped.
                        If Math.Abs(postergati) > 100000 Then
                            If ptr_trimestre.quarto = 4 Then
                                ' The next quarter is quarter 1 of the following year after
                                ' quarter 4, or Nothing for 2100.
                                ptr_successivo = If(ptr_trimestre.anno < 2100, m_lista_trimestri(ptr_trimestre.anno + 1 - ANNO_OFFSET, 0), Nothing)
                            Else
                                ptr_successivo = m_lista_trimestri(ptr_trimestre.anno - ANNO_OFFSET, ptr_trimestre.quarto)
                            End If
                            ' If the next quarter takes part in this update, is scalare-type and
                            ' has scalare rows, its own rows carry the postergati. Here it is only
                            ' counted for the message.
                            If IsNothing(ptr_successivo) = False AndAlso loc_trimestri.Contains(ptr_successivo) AndAlso
                                ptr_successivo.tipo_inserimento = INS_SCALARE AndAlso ptr_successivo.lista_scalare.Count > 0 Then
                                'la scalare del trimestre successivo riprende i postergati con la propria competenza
                                msg_2 += 1
                            Else
                                'riga fittizia al primo giorno del trimestre successivo
                                If IsNothing(ptr_successivo) = False AndAlso loc_trimestri.Contains(ptr_successivo) AndAlso
                                    ptr_successivo.tipo_inserimento = INS_SCALARE Then
                                    ' msg_3 counts a next quarter that is scalare-type but has no
                                    ' scalare rows; msg_1 counts every other case. Either way a
                                    ' row is added on the first day of the next quarter.
                                    msg_3 += 1
                                Else
                                    msg_1 += 1
                                End If
                                comparatore.data_confronto = data_fine.AddDays(1)
                                loc_indice = m_lista_scalare.FindLastIndex(AddressOf comparatore.ValutaScalareNonSuccessiva)
                                ' Scalare rows are cumulative, so the added row's saldi is the
                                ' remainder plus the balance at that date. Example: 300,000 and
                                ' 2,000,000 give 2,300,000, and inserisci_riga_scalare then
                                ' produces a movement of avere 300,000.
                                If loc_indice >= 0 Then postergati += m_lista_scalare(loc_indice).saldi
                                ptr_riga_scalare = New riga_scalare
                                ptr_riga_scalare.SetEditableData(data_fine.AddDays(1), postergati, 0, 0, "")
                                inserisci_riga_scalare(ptr_riga_scalare, loc_lista_movimenti, ptr_trimestre.data_default_operazione_scalare(ptr_riga_scalare.valuta),
                                                       ptr_trimestre.tipo_rettifiche_coincidenti, ptr_trimestre.tipo_rimessa_scalare, offset_posizione)
                                ptr_riga_scalare = Nothing
                            End If
                        End If
                    End If

                    ' Availability dates are computed on this quarter's generated movements before
                    ' they are committed to it.
                    dati_trimestre.AggiornaDataDisponibilità(loc_lista_movimenti, ptr_trimestre)
                    If ptr_trimestre.CommittDaContoAggiornato(loc_lista_movimenti, m_lista_movimenti, m_lista_scalare, offset_precedente) = False Then
                        loc_errore = MSG0x0A07
                        Exit For
                    End If
                End If
                ' Cost and paper lists are appended for every processed quarter, whichever way it
                ' was entered.
                aggiungi_liste_costi_competenze(ptr_trimestre)
                ' Records the quarter's own consistency, as IsConsistente compares it later.
                m_lista_trimestri_consistenti(ptr_trimestre.anno - ANNO_OFFSET, ptr_trimestre.quarto - 1) = ptr_trimestre.IsConsistente
            Next
            ' The postergati summary is shown once for the whole update, even when the loop
            ' stopped on an error.
            genera_stringa_postergati(msg_1, msg_2, msg_3, msg_4, silent)

            If loc_errore = "" Then
                'i trimestri successivi con dati restano da aggiornare
                For loc_indice = (anno - ANNO_OFFSET) * 4 + quarto To m_lista_trimestri.Length - 1
                    ' Quarters after the update limit that hold data are notified through the
                    ' overload without arguments.
                    ptr_trimestre = m_lista_trimestri(loc_indice \ 4, loc_indice Mod 4)
                    If IsNothing(ptr_trimestre) = False AndAlso ptr_trimestre.IsEmpty = False Then ptr_trimestre.CommittDaContoAggiornato()
                Next

                '----- CHIUSURA DEL CONTO STORICO -----
                ptr_trimestre = loc_trimestri(loc_trimestri.Count - 1)
                ' The last update point is the last non-empty quarter processed, which can be
                ' earlier than (anno, quarto).
                m_anno_ultimo_aggiornamento = ptr_trimestre.anno
                m_quarto_ultimo_aggiornamento = ptr_trimestre.quarto
                data_fine = dati_trimestre.data_fine_solare(ptr_trimestre.anno, ptr_trimestre.quarto)
                dati_trimestre.Inserisci_riprese_trimestrali(m_lista_scalare, data_fine)
                ' Finalizza_conto receives m_postergati_scalare by reference, and a failure here
                ' leaves the update incomplete.
                If dati_trimestre.Finalizza_conto(m_lista_movimenti, m_lista_scalare, m_postergati_scalare, data_fine, VALUTA_EURO) = False Then
                    loc_errore = MSG0x0A05
                End If
            End If
            If loc_errore <> "" Then
                If Not silent Then MsgBox(loc_errore, MsgBoxStyle.Critical, MSG0x0000)
                Return False
            End If
            ' The final balance is the plain sum of all account movements, after finalisation.
            m_saldo_finale_movimenti = 0
            For Each ptr_riga_movimento In m_lista_movimenti
                m_saldo_finale_movimenti += ptr_riga_movimento.avere - ptr_riga_movimento.dare
            Next
            ' Valuta order was needed for building. The list is left in data operazione order for
            ' the user.
            m_lista_movimenti.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

            'conto chiuso nell'ultimo trimestre? (in modalita' silenziosa no: le competenze proseguono a fine trimestre)
            If silent = False AndAlso m_lista_scalare.Count > 0 AndAlso
                MsgBox(MSG0x0A0A, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Yes Then
                ' Without postergati, one confirmation closes the account. With postergati, a
                ' second question about NUMERO_GIORNI_A_CHIUSURA_SCALARE days must also be
                ' answered Yes.
                chiuso = m_postergati_scalare = 0 OrElse
                    MsgBox(MSG0x0A0B & NUMERO_GIORNI_A_CHIUSURA_SCALARE.ToString & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Yes
            End If
            m_conto_completo = chiuso
            If chiuso Then
                ' For a closed account, the last possible date is the last scalare valuta.
                ' Ultimo_giorno_finale is then called with that date plus the closing days.
                m_ultima_data_possibile = m_lista_scalare(m_lista_scalare.Count - 1).valuta
                dati_trimestre.Ultimo_giorno_finale(m_lista_scalare, m_ultima_data_possibile.AddDays(NUMERO_GIORNI_A_CHIUSURA_SCALARE), STRINGA_CHIUSURA_CONTO)
            Else
                ' An open account runs to the solar end of the last processed quarter.
                m_ultima_data_possibile = data_fine
            End If

            ' Reached only without errors. From now on IsConsistente can return True, and the
            ' Associa_competenze checks depend on it.
            m_esito_ultimo_aggiornamento = True
            Return True
        Catch ex As Exception
            ' An exception leaves the lists partly rebuilt with m_esito_ultimo_aggiornamento
            ' False. The Finally block restores the cursor in every case.
            If Not silent Then MsgBox(MSG0x0A06, MsgBoxStyle.Critical, MSG0x0000)
            Return False
        Finally
            Ripristina_cursore()
        End Try
    End Function
End Class
