' Holds every setting of a recalculation for one dati_conto, together with the working lists of
' debit rates, credit rates, CMS rates, credit lines (fidi) and correcting movements (storni), and
' moves them between the account, an editing grid and a text file. The constructor sets defaults,
' and the Importa methods copy rows from the account. Get*BindingList hands out cloned rows for
' editing. CommittData applies the edited settings and, through the Committ functions, replaces
' the working lists with sorted clones of the edited rows. Load and Save read and write the same
' line sequence. Shared helpers map enums to labels, test balances against credit lines, and build
' and display capitalization periods.
Partial Public Class dati_ricalcolo

	''' <summary>
	''' Set by Dispose; once True, most instance methods throw ObjectDisposedException instead of
	''' touching the lists, which Dispose sets to Nothing.
	''' </summary>
	Protected disposed As Boolean


#Region " Proprieta (variabili membro) "

	''' <summary>
	''' The account these parameters belong to; it may be Nothing, and then the import methods leave
	''' their lists empty and both reference dates fall back to their defaults. It is assigned only
	''' in the constructor.
	''' </summary>
	Private m_conto As dati_conto

	'valuta finale in Euro o in Lira
	Private m_tipo_valuta As Byte
	''' <summary>
	''' Compared with VALUTA_LIRE and VALUTA_EURO; it decides whether imported rows are converted to
	''' lire and is handed to every row loader and saver so amounts are read and written in this
	''' currency. Changed by CommittData, Load and CambiaValuta.
	''' </summary>
	Public ReadOnly Property tipo_valuta As Byte
		Get
			Return Me.m_tipo_valuta
		End Get
	End Property

	'Tipo ordinamento all'interno di un giorno solo
	' 0: data di valuta
	' 1: data di disponibilità
	' 2: data di operazione
	Private m_ordinamento_data As tipo_ordinamento_data
	''' <summary>
	''' Read-only here; it changes only through CommittData or Load, which parses it with
	''' tipo_ordinamento_data_TryParse.
	''' </summary>
	Public ReadOnly Property ordinamento_data As tipo_ordinamento_data
		Get
			Return Me.m_ordinamento_data
		End Get
	End Property

	'flag per indicare se prima i dare o IN ORDINE QUALLE APPARAIONO Nel CONTO STORICO
	Private m_ordinamento_disponibili As tipo_saldi_disponibili
	''' <summary>
	''' The constructor default is prima_avere; saldiDisponibili2stringa gives the two orders their
	''' labels, credit entries first or debit entries first.
	''' </summary>
	Public ReadOnly Property ordinamento_disponibili As tipo_saldi_disponibili
		Get
			Return Me.m_ordinamento_disponibili
		End Get
	End Property

	'Elenco movimenti di storno (da aggiungere)
	Private m_lista_storni As List(Of riga_movimenti)
	''' <summary>
	''' Returns the stored list itself rather than a copy, so changes made through it skip the
	''' availability-date recalculation and the sorting that CommittStorniBindingList applies.
	''' </summary>
	Public ReadOnly Property lista_storni As List(Of riga_movimenti)
		Get
			Return Me.m_lista_storni
		End Get
	End Property

	'Elenco tassi
	Private m_lista_tassi_debito As List(Of riga_condizioni_competenza)
	''' <summary>
	''' Working list of debit-rate rows, sorted with ComparaCostiByDecorrenzaLimite after a commit;
	''' the stored list object is returned, so a conversion run through this property changes the
	''' stored rows.
	''' </summary>
	Public ReadOnly Property lista_tassi_debito As List(Of riga_condizioni_competenza)
		Get
			Return Me.m_lista_tassi_debito
		End Get
	End Property

	Private m_lista_tassi_credito As List(Of riga_condizioni_competenza)
	''' <summary>
	''' Importa_competenze_da_conto converts credit rates through this property, which reaches the
	''' stored rows because the getter returns the list itself.
	''' </summary>
	Public ReadOnly Property lista_tassi_credito As List(Of riga_condizioni_competenza)
		Get
			Return Me.m_lista_tassi_credito
		End Get
	End Property

	Private m_lista_CMS As List(Of riga_condizioni_competenza)
	''' <summary>
	''' Working list of CMS rate rows; like the other rate lists it is emptied by Flush_liste_costi
	''' and refilled by import, commit or Load.
	''' </summary>
	Public ReadOnly Property lista_CMS As List(Of riga_condizioni_competenza)
		Get
			Return Me.m_lista_CMS
		End Get
	End Property

	Private m_lista_fidi As List(Of riga_condizioni_competenza)
	''' <summary>
	''' Credit-line rows; IsExtraFido scans them from the end and so needs ascending decorrenza,
	''' which CommittFidiBindingList sets by sorting.
	''' </summary>
	Public ReadOnly Property lista_fidi As List(Of riga_condizioni_competenza)
		Get
			Return Me.m_lista_fidi
		End Get
	End Property

	''' <summary>
	''' Builds a new list of clones on every call and converts each clone from lire to euro when the
	''' parameters are in lire, so the caller always gets euro amounts and the stored rows keep
	''' their own currency.
	''' </summary>
	Public ReadOnly Property lista_fidi_COPIA_EURO As List(Of riga_condizioni_competenza)
		Get
			' A missing list yields Nothing rather than an empty list.
			If IsNothing(Me.m_lista_fidi) Then Return Nothing

			Dim ll = New List(Of riga_condizioni_competenza)

			Dim rigalira As riga_condizioni_competenza
			If Me.m_tipo_valuta = VALUTA_LIRE Then
				For Each riga In Me.m_lista_fidi
					' The conversion acts on the object returned by Clone, leaving the list's own
					' element as it was.
					rigalira = riga.Clone
					riga_condizioni_competenza.Converti_Lira2Euro(rigalira)
					ll.Add(rigalira)
					rigalira = Nothing
				Next
			Else
				For Each riga In Me.m_lista_fidi
					ll.Add(riga.Clone)
				Next
			End If

			Return ll

		End Get
	End Property

	'limite capitalizzazione debitori
	Private m_soglia_debitori As Date
	''' <summary>
	''' In Definisci_periodi a threshold like this splits each kind: quarters up to and including
	''' the solar quarter containing it use the ante setting, later quarters the post setting.
	''' </summary>
	Public ReadOnly Property soglia_capitalizzazione_debitori As Date
		Get
			Return Me.m_soglia_debitori
		End Get
	End Property


	'limite capitalizzazione creditori
	Private m_soglia_creditori As Date
	''' <summary>
	''' Credit-interest threshold; Load reads it with Date.TryParse and Save writes it with
	''' DTFI.ShortDatePattern.
	''' </summary>
	Public ReadOnly Property soglia_capitalizzazione_creditori As Date
		Get
			Return Me.m_soglia_creditori
		End Get
	End Property

	'limite capitalizzazione CMS
	Private m_soglia_CMS As Date
	''' <summary>
	''' CMS threshold, starting at DEFAULT_SOGLIA_CAPITALIZZAZIONE_CMS from the constructor.
	''' </summary>
	Public ReadOnly Property soglia_capitalizzazione_CMS As Date
		Get
			Return Me.m_soglia_CMS
		End Get
	End Property

	'limite capitalizzazione spese
	Private m_soglia_spese As Date
	''' <summary>
	''' Expenses threshold, starting at DEFAULT_SOGLIA_CAPITALIZZAZIONE_SPESE.
	''' </summary>
	Public ReadOnly Property soglia_capitalizzazione_spese As Date
		Get
			Return Me.m_soglia_spese
		End Get
	End Property


	'flag per indicare se capitalizzare prima della variazione di tasso a debito
	Private m_ante_debitori As tipo_capitalizzazione
	''' <summary>
	''' Debit mode before the threshold, default semplice; in Definisci_periodi semplice yields
	''' one-quarter periods that all capitalize at the end of their segment.
	''' </summary>
	Public ReadOnly Property ante_capitalizzazione_debitori As tipo_capitalizzazione
		Get
			Return Me.m_ante_debitori
		End Get
	End Property

	'flag per indicare se capitalizzare prima della variazione di tasso a credito
	Private m_ante_creditori As tipo_capitalizzazione
	''' <summary>
	''' Credit mode before the threshold, default annuale, while the post setting defaults to
	''' trimestrale.
	''' </summary>
	Public ReadOnly Property ante_capitalizzazione_creditori As tipo_capitalizzazione
		Get
			Return Me.m_ante_creditori
		End Get
	End Property

	'flag per indicare se capitalizzare prima della variazione di aliquota CMS
	Private m_ante_CMS As tipo_capitalizzazione
	''' <summary>
	''' CMS mode before the threshold, default semplice.
	''' </summary>
	Public ReadOnly Property ante_capitalizzazione_CMS As tipo_capitalizzazione
		Get
			Return Me.m_ante_CMS
		End Get
	End Property

	'flag per indicare se capitalizzare prima del pagamento delle spese
	Private m_ante_spese As tipo_capitalizzazione
	''' <summary>
	''' Expenses mode before the threshold, default semplice.
	''' </summary>
	Public ReadOnly Property ante_capitalizzazione_spese As tipo_capitalizzazione
		Get
			Return Me.m_ante_spese
		End Get
	End Property


	'flag per indicare se capitalizzare dopo la variazione di tasso a debito
	Private m_post_debitori As tipo_capitalizzazione
	''' <summary>
	''' Debit mode after the threshold; for debit and credit interest, Definisci_periodi can replace
	''' it from fixed quarters on through cap_semplice_2013 and cap_annuale_TUB.
	''' </summary>
	Public ReadOnly Property post_capitalizzazione_debitori As tipo_capitalizzazione
		Get
			Return Me.m_post_debitori
		End Get
	End Property

	'flag per indicare se capitalizzare dopo la variazione di tasso a credito
	Private m_post_creditori As tipo_capitalizzazione
	''' <summary>
	''' Default trimestrale; in Definisci_periodi a quarterly credit quarter at or before the bank's
	''' switch quarter is still treated as annual.
	''' </summary>
	Public ReadOnly Property post_capitalizzazione_creditori As tipo_capitalizzazione
		Get
			Return Me.m_post_creditori
		End Get
	End Property

	'flag per indicare se capitalizzare dopo la variazione di aliquota CMS
	Private m_post_CMS As tipo_capitalizzazione
	''' <summary>
	''' CMS mode after the threshold, default semplice.
	''' </summary>
	Public ReadOnly Property post_capitalizzazione_CMS As tipo_capitalizzazione
		Get
			Return Me.m_post_CMS
		End Get
	End Property

	'flag per indicare se capitalizzare dopo il pagamento delle spese
	Private m_post_spese As tipo_capitalizzazione
	''' <summary>
	''' Expenses mode after the threshold, default semplice.
	''' </summary>
	Public ReadOnly Property post_capitalizzazione_spese As tipo_capitalizzazione
		Get
			Return Me.m_post_spese
		End Get
	End Property


	'periodicità dei CMS prima del cambio di periodicità
	Private m_ante_periodo_CMS As tipo_capitalizzazione
	''' <summary>
	''' Typed as tipo_capitalizzazione but used as a length: in Definisci_periodi, when CMS
	''' capitalizes semplice and this is annuale, CMS periods cover a calendar year instead of one
	''' quarter.
	''' </summary>
	Public ReadOnly Property ante_periodo_CMS As tipo_capitalizzazione
		Get
			Return Me.m_ante_periodo_CMS
		End Get
	End Property

	'periodicità dei CMS dopo il cambio di periodicità
	Private m_post_periodo_CMS As tipo_capitalizzazione
	''' <summary>
	''' The same period length for quarters after the CMS threshold; the default is trimestrale on
	''' both sides.
	''' </summary>
	Public ReadOnly Property post_periodo_CMS As tipo_capitalizzazione
		Get
			Return Me.m_post_periodo_CMS
		End Get
	End Property

	'flag per indicare se imputare gli interessi subito alla data di decorrenza
	Private m_capital_variazione_creditori As Boolean
	''' <summary>
	''' In Definisci_periodi the matching flag lets an annual period cut short by a segment end
	''' capitalize at that end instead of at the year's last quarter.
	''' </summary>
	Public ReadOnly Property capital_variazione_creditori As Boolean
		Get
			Return Me.m_capital_variazione_creditori
		End Get
	End Property

	'flag per indicare se capitalizzare gli interessi subito alla data di decorrenza
	Private m_capital_variazione_debitori As Boolean
	''' <summary>
	''' Debit counterpart of the immediate-capitalization flag; default False.
	''' </summary>
	Public ReadOnly Property capital_variazione_debitori As Boolean
		Get
			Return Me.m_capital_variazione_debitori
		End Get
	End Property

	'flag per indicare se capitalizzare gli interessi subito alla data di decorrenza
	Private m_capital_variazione_CMS As Boolean
	''' <summary>
	''' CMS counterpart of the immediate-capitalization flag; default False.
	''' </summary>
	Public ReadOnly Property capital_variazione_CMS As Boolean
		Get
			Return Me.m_capital_variazione_CMS
		End Get
	End Property

	'flag per indicare se capitalizzare subito dopo al data di decorrenza del costo il nuovo valore delle spese
	Private m_capital_variazione_spese As Boolean
	''' <summary>
	''' Expenses counterpart of the immediate-capitalization flag; default False.
	''' </summary>
	Public ReadOnly Property capital_variazione_spese As Boolean
		Get
			Return Me.m_capital_variazione_spese
		End Get
	End Property

	Private m_calcolo_creditori As tipo_calcolo_creditori
	''' <summary>
	''' Three choices, labelled in calcolo_creditori2stringa as determined in recalculation, bank
	''' originals recapitalized, or kept as in the bank account; default ricalcolati.
	''' </summary>
	Public ReadOnly Property calcolo_creditori As tipo_calcolo_creditori
		Get
			Return Me.m_calcolo_creditori
		End Get
	End Property

	'flag per il tipo di aliquote usate
	Private m_aliquota_creditori_trimestre As Boolean
	''' <summary>
	''' Stored only in files of VERSIONE_4 or later; loading an older file resets it to False.
	''' </summary>
	Public ReadOnly Property aliquota_creditori_trimestre As Boolean
		Get
			Return Me.m_aliquota_creditori_trimestre
		End Get
	End Property

	Private m_tipo_rimessa_creditori As tipo_rimessa
	''' <summary>
	''' Default DEFAULT_RIMESSA_MOVIMENTI; Load parses it with riga_movimenti.tipo_rimessa_TryParse.
	''' </summary>
	Public ReadOnly Property tipo_rimessa_creditori As tipo_rimessa
		Get
			Return Me.m_tipo_rimessa_creditori
		End Get
	End Property

	'condizioni imputaz rimesse anno10
	Private m_rimessa_prescritto As tipo_rimessa_pagata_prescritto
	''' <summary>
	''' Labels in rimessa_prescritta2stringa: bank extra-fido, bank intra/extra-fido,
	''' recalculation-only extra-fido, recalculation-only intra/extra-fido; default banca_tutto.
	''' </summary>
	Public ReadOnly Property rimessa_prescritto As tipo_rimessa_pagata_prescritto
		Get
			Return Me.m_rimessa_prescritto
		End Get
	End Property
	Private m_rimessa_decennio As tipo_rimessa_pagata_decennio
	''' <summary>
	''' Labels in rimessa_decennio2stringa; the default niente is labelled Niente.
	''' </summary>
	Public ReadOnly Property rimessa_decennio As tipo_rimessa_pagata_decennio
		Get
			Return Me.m_rimessa_decennio
		End Get
	End Property

	'flag per pagare o meno i debiti
	Private m_paga_debitori As Boolean
	''' <summary>
	''' Payment flag for debit interest; default True, like the CMS and expenses flags.
	''' </summary>
	Public ReadOnly Property paga_debitori As Boolean
		Get
			Return Me.m_paga_debitori
		End Get
	End Property

	'flag per pagare o meno le ccms
	Private m_paga_CMS As Boolean
	''' <summary>
	''' Payment flag for CMS, saved as 1/0 or True/False like every Boolean setting.
	''' </summary>
	Public ReadOnly Property paga_CMS As Boolean
		Get
			Return Me.m_paga_CMS
		End Get
	End Property

	'flag per pagare o meno le spese
	Private m_paga_spese As Boolean
	''' <summary>
	''' Payment flag for expenses; the three payment flags follow the reserved lines in the file.
	''' </summary>
	Public ReadOnly Property paga_spese As Boolean
		Get
			Return Me.m_paga_spese
		End Get
	End Property

	Private m_applica_rettifiche As Boolean
	''' <summary>
	''' A file line reading 'riservato' loads this flag as False.
	''' </summary>
	Public ReadOnly Property applica_rettifiche As Boolean
		Get
			Return Me.m_applica_rettifiche
		End Get
	End Property

	Private m_cap_semplice_2013 As Boolean
	''' <summary>
	''' Read only from VERSIONE_4 files; passed to Definisci_periodi, it switches credit and debit
	''' interest to semplice for quarters after n_2013.
	''' </summary>
	Public ReadOnly Property cap_semplice_2013 As Boolean
		Get
			Return Me.m_cap_semplice_2013
		End Get
	End Property

	Private m_cap_annuale_TUB As Boolean
	''' <summary>
	''' Read only from VERSIONE_4 files; passed to Definisci_periodi, it switches credit and debit
	''' interest to annuale after n_TUB and gives debit periods a forced_date.
	''' </summary>
	Public ReadOnly Property cap_annuale_TUB As Boolean
		Get
			Return Me.m_cap_annuale_TUB
		End Get
	End Property

	'flag per indicare se effettuare ricalcolo prerisoluzionale Ex sentenza Capitolo 3
	Private m_ricalcolo_ex_sentenza As Boolean
	''' <summary>
	''' Stored as the fourth line of the parameter block, right after calcolo_creditori.
	''' </summary>
	Public ReadOnly Property ricalcolo_ex_sentenza As Boolean
		Get
			Return Me.m_ricalcolo_ex_sentenza
		End Get
	End Property

	'calcolo data inizio ultimo decennio
	Private m_data_prescrizione As Date
	''' <summary>
	''' The constructor sets it to the day before dati_trimestre.data_inizio_solare of its fixed
	''' year and quarter; Load takes it from the line after the movements block.
	''' </summary>
	Public ReadOnly Property data_prescrizione As Date
		Get
			Return Me.m_data_prescrizione
		End Get
	End Property

	'flag per indicare se usare valori "rettificati" del saldo bancario
	Private m_utilizza_saldo As tipo_utilizza_saldo
	''' <summary>
	''' Three values: rettificato, banca and successivo. Files before VERSIONE_2 load rettificato,
	''' and a Boolean in the file maps True to banca and False to rettificato.
	''' </summary>
	Public ReadOnly Property utilizza_saldo As tipo_utilizza_saldo
		Get
			Return Me.m_utilizza_saldo
		End Get
	End Property


	'Tipo scansione
	' 0: orizzontale (per trimestre)
	' 1: verticale (per competenza)
	Private m_scansione_competenze As tipo_scansione_competenze
	''' <summary>
	''' Written as its integer or name; files before VERSIONE_2 load orizzontale.
	''' </summary>
	Public ReadOnly Property scansione_competenze As tipo_scansione_competenze
		Get
			Return Me.m_scansione_competenze
		End Get
	End Property

	'flag per indicare se controllare al ribasso possibilità di legittimazione extra-fido
	Private m_ridetermina_fido_inferiore As Boolean
	''' <summary>
	''' Default False, also applied to files before VERSIONE_2.
	''' </summary>
	Public ReadOnly Property ridetermina_fido_inferiore As Boolean
		Get
			Return Me.m_ridetermina_fido_inferiore
		End Get
	End Property

	'flag per indicare se attivare controllo rettifiche con saldo extra fido
	Private m_abilita_controllo_rettifiche As Boolean
	''' <summary>
	''' Default True, also applied to files before VERSIONE_2.
	''' </summary>
	Public ReadOnly Property abilita_controllo_rettifiche As Boolean
		Get
			Return Me.m_abilita_controllo_rettifiche
		End Get
	End Property

	'flag per indicare se qual è il punto di analisi per periodo extrafido negativo
	' 0: inizio
	' 1: prima cci cms legittime
	' 2: prima cci cms illegittime
	' 3: fine
	Private m_pos_extrafido_rettificato As tipo_posizione_extra_rettificato
	''' <summary>
	''' Default prima_CMS_illegittime, also applied to files before VERSIONE_2.
	''' </summary>
	Public ReadOnly Property pos_extrafido_rettificato As tipo_posizione_extra_rettificato
		Get
			Return Me.m_pos_extrafido_rettificato
		End Get
	End Property


	'Binding lists
	Private m_storni_bindingList As MyBindingList(Of riga_movimenti)
	''' <summary>
	''' Each binding list is Nothing until its Get function builds it, and returns to Nothing after
	''' a flush or a commit; a Committ function does nothing while its field is Nothing.
	''' </summary>
	Private m_tassi_debito_bindingList As MyBindingList(Of riga_condizioni_competenza)
	Private m_tassi_credito_bindingList As MyBindingList(Of riga_condizioni_competenza)
	Private m_CMS_bindingList As MyBindingList(Of riga_condizioni_competenza)
	Private m_fidi_bindingList As MyBindingList(Of riga_condizioni_competenza)

#End Region

#Region " Procedure proprietà conto correte "

#Region " Liquidaz e CMS "

	'tipo di liquidazione trimestri antergati debitori
	'	0: salvare il saldo dei trimestri precedenti
	'	1: calcolare e imputare/pagare anche gli interessi debitori dei trimestri precedenti
	Private m_liquidazione_debitori As tipo_liquidazione_antergata
	''' <summary>
	''' Unlike most settings, this one has a public setter, as do liquidazione_creditori,
	''' liquidazione_CMS and saldi_CMS, so they can change without CommittData.
	''' </summary>
	Public Property liquidazione_debitori As tipo_liquidazione_antergata
		Get
			Return Me.m_liquidazione_debitori
		End Get
		Set(ByVal Value As tipo_liquidazione_antergata)
			Me.m_liquidazione_debitori = Value
		End Set
	End Property

	'tipo di liquidazione trimestri antergati creditori
	'	0: salvare il saldo dei trimestri precedenti
	'	1: calcolare e imputare/pagare anche gli interessi creditori dei trimestri precedenti
	Private m_liquidazione_creditori As tipo_liquidazione_antergata
	''' <summary>
	''' Read by Load just before the credit-rate block and written by Save in the same place.
	''' </summary>
	Public Property liquidazione_creditori As tipo_liquidazione_antergata
		Get
			Return Me.m_liquidazione_creditori
		End Get
		Set(ByVal Value As tipo_liquidazione_antergata)
			Me.m_liquidazione_creditori = Value
		End Set
	End Property

	'tipo di liquidazione trimestri antergati CMS
	'	0: salvare il saldo dei trimestri precedenti
	'	1: calcolare e imputare anche gli interessi su CMS dei trimestri precedent
	Private m_liquidazione_CMS As tipo_liquidazione_antergata
	''' <summary>
	''' Read by Load just before the CMS rate block, followed by saldi_CMS.
	''' </summary>
	Public Property liquidazione_CMS As tipo_liquidazione_antergata
		Get
			Return Me.m_liquidazione_CMS
		End Get
		Set(ByVal Value As tipo_liquidazione_antergata)
			Me.m_liquidazione_CMS = Value
		End Set
	End Property

	' tipo calcolo CMS:
	'	0 trimestrale progressivo
	'	1 trimestrale ritroattivo
	Private m_saldi_CMS As tipo_saldi_CMS
	''' <summary>
	''' Parsed on load by dati_trimestre.tipo_saldi_CMS_TryParse; default valuta_scalare.
	''' </summary>
	Public Property saldi_CMS As tipo_saldi_CMS
		Get
			Return Me.m_saldi_CMS
		End Get
		Set(ByVal Value As tipo_saldi_CMS)
			Me.m_saldi_CMS = Value
		End Set
	End Property

#End Region

#End Region

#Region " Variabili esterne "

	'per imputazioni data di inizio
	Public ReadOnly Property data_riferimento_iniziale As Date
		Get
			' Each check guards the next access: the account, then its lista_scalare, then a
			' non-empty list, before the first row's valuta is read.
			If Not IsNothing(Me.m_conto) Then
				If Not IsNothing(Me.m_conto.lista_scalare) Then
					If Me.m_conto.lista_scalare.Count > 0 Then
						Return Me.m_conto.lista_scalare(0).valuta
					End If
				End If
			End If
			' Fallback used when there is no account, no scalar list, or an empty one.
			Return dati_trimestre.data_inizio_solare(2000, 1)
		End Get
	End Property

	'per imputazioni data di fine
	Public ReadOnly Property data_riferimento_finale As Date
		Get
			' Once the account's lista_scalare is built, its last possible date; before that, no end.
			If Not IsNothing(Me.m_conto) AndAlso Not IsNothing(Me.m_conto.lista_scalare) AndAlso Me.m_conto.lista_scalare.Count > 0 Then
				Return Me.m_conto.ultima_data_possibile
			End If
			Return Date.MaxValue
		End Get
	End Property

#End Region

#Region " Costruttore riinizializzatore (in funzione) "

	''' <summary>
	''' Gives every setting its default so an object is usable without Load; the working lists start
	''' empty and every binding list starts as Nothing.
	''' </summary>
	Public Sub New(ByVal l_conto As dati_conto)
		Me.disposed = False

		'variabili 
		Me.m_conto = l_conto

		Me.m_tipo_valuta = VALUTA_EURO
		Me.m_ordinamento_data = tipo_ordinamento_data.data_valuta
		Me.m_ordinamento_disponibili = tipo_saldi_disponibili.prima_avere

		Me.m_lista_storni = New List(Of riga_movimenti)
		' Capacity only reserves room; the lists still grow beyond it.
		Me.m_lista_storni.Capacity = 200
		Me.m_lista_tassi_debito = New List(Of riga_condizioni_competenza)
		Me.m_lista_tassi_debito.Capacity = 3
		Me.m_lista_tassi_credito = New List(Of riga_condizioni_competenza)
		Me.m_lista_tassi_credito.Capacity = 3
		Me.m_lista_CMS = New List(Of riga_condizioni_competenza)
		Me.m_lista_CMS.Capacity = 3
		Me.m_lista_fidi = New List(Of riga_condizioni_competenza)
		Me.m_lista_fidi.Capacity = 3

		' By default all three kinds keep the balance of earlier quarters rather than recomputing
		' their interest.
		Me.m_liquidazione_debitori = tipo_liquidazione_antergata.saldo_precedenti
		Me.m_liquidazione_creditori = tipo_liquidazione_antergata.saldo_precedenti
		Me.m_liquidazione_CMS = tipo_liquidazione_antergata.saldo_precedenti

		Me.m_saldi_CMS = tipo_saldi_CMS.valuta_scalare

		' Defaults: credit interest annual before its threshold and quarterly after; debit, CMS
		' and expenses simple on both sides; CMS periods quarterly.
		Me.m_ante_debitori = tipo_capitalizzazione.semplice
		Me.m_ante_creditori = tipo_capitalizzazione.annuale
		Me.m_ante_CMS = tipo_capitalizzazione.semplice
		Me.m_ante_spese = tipo_capitalizzazione.semplice
		Me.m_soglia_debitori = DEFAULT_SOGLIA_CAPITALIZZAZIONE_DEBITORI
		Me.m_soglia_creditori = DEFAULT_SOGLIA_CAPITALIZZAZIONE_CREDITORI
		Me.m_soglia_CMS = DEFAULT_SOGLIA_CAPITALIZZAZIONE_CMS
		Me.m_soglia_spese = DEFAULT_SOGLIA_CAPITALIZZAZIONE_SPESE
		Me.m_post_debitori = tipo_capitalizzazione.semplice
		Me.m_post_creditori = tipo_capitalizzazione.trimestrale
		Me.m_post_CMS = tipo_capitalizzazione.semplice
		Me.m_post_spese = tipo_capitalizzazione.semplice
		Me.m_ante_periodo_CMS = tipo_capitalizzazione.trimestrale
		Me.m_post_periodo_CMS = tipo_capitalizzazione.trimestrale

		Me.m_capital_variazione_creditori = False
		Me.m_capital_variazione_debitori = False
		Me.m_capital_variazione_CMS = False
		Me.m_capital_variazione_spese = False

		Me.m_calcolo_creditori = tipo_calcolo_creditori.ricalcolati

		Me.m_aliquota_creditori_trimestre = False

		Me.m_tipo_rimessa_creditori = DEFAULT_RIMESSA_MOVIMENTI

		Me.m_rimessa_prescritto = tipo_rimessa_pagata_prescritto.banca_tutto
		Me.m_rimessa_decennio = tipo_rimessa_pagata_decennio.niente

		Me.m_paga_debitori = True
		Me.m_paga_CMS = True
		Me.m_paga_spese = True

		Me.m_applica_rettifiche = False

		Me.m_cap_semplice_2013 = False
		Me.m_cap_annuale_TUB = False

		Me.m_ricalcolo_ex_sentenza = False

		' One day before the start of that solar quarter, computed with DateAdd.
		Me.m_data_prescrizione = DateAdd(DateInterval.Day, -1, dati_trimestre.data_inizio_solare(1990, 1))


		' These five defaults are the same ones Load applies to files older than VERSIONE_2.
		Me.m_utilizza_saldo = tipo_utilizza_saldo.rettificato

		Me.m_scansione_competenze = tipo_scansione_competenze.orizzontale

		Me.m_ridetermina_fido_inferiore = False
		Me.m_abilita_controllo_rettifiche = True

		Me.m_pos_extrafido_rettificato = tipo_posizione_extra_rettificato.prima_CMS_illegittime

		'Binding lists
		Me.m_storni_bindingList = Nothing
		Me.m_tassi_debito_bindingList = Nothing
		Me.m_tassi_credito_bindingList = Nothing
		Me.m_CMS_bindingList = Nothing
		Me.m_fidi_bindingList = Nothing

	End Sub

#End Region

#Region " Procedure di impostazione parametri (liste iniziali) "


	'importa dati dal conto(prima della ridetermina)
	'SE l_tipo_competenza == -1 allora importa tutto il conto
	Public Sub Importa_competenze_da_conto(Optional ByVal l_tipo_competenza As tipo_competenza = -1)
		' Replaces the selected working lists with clones of the account's rows; -1 selects all
		' three kinds. Each selected kind first drops its binding list and empties its working
		' list, so rows being edited are discarded. When the parameters are in lire, the copied
		' rows are then converted with Converti_Euro2Lira.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Importa_competenze_da_conto(): This object has been disposed.")
		End If

		'rasserena
		Dim riga As riga_condizioni_competenza

		' With -1, the two flushes below already clear all three kinds; the later branches clear
		' their own kind again and find nothing left.
		If l_tipo_competenza = tipo_competenza.tasso_debito Or l_tipo_competenza = -1 Then
			'pulisci eventuali bindinglist
			FlushCostiBindingLists(l_tipo_competenza)
			Flush_liste_costi(l_tipo_competenza)


			' With no account, the list stays empty.
			If Not IsNothing(Me.m_conto) Then
				'crea
				For Each riga In Me.m_conto.lista_tassi_debito
					'aggingi
					Me.m_lista_tassi_debito.Add(riga.Clone)
				Next
			End If

			' The conversion runs only when there are rows and the parameters are in lire.
			If Me.m_tipo_valuta = VALUTA_LIRE AndAlso Me.m_lista_tassi_debito.Count > 0 Then
				'converti in lire
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_tassi_debito)
			End If
		End If
		' Credit rates follow the same steps: flush, copy clones from the account, convert when in
		' lire.
		If l_tipo_competenza = tipo_competenza.tasso_credito Or l_tipo_competenza = -1 Then
			'pulisci eventuali bindinglist
			FlushCostiBindingLists(tipo_competenza.tasso_credito)
			Flush_liste_costi(tipo_competenza.tasso_credito)


			If Not IsNothing(Me.m_conto) Then
				'crea
				For Each riga In Me.m_conto.lista_tassi_credito
					'aggingi
					Me.m_lista_tassi_credito.Add(riga.Clone)
				Next
			End If

			If Me.m_tipo_valuta = VALUTA_LIRE AndAlso Me.m_lista_tassi_credito.Count > 0 Then
				'converti in lire
				riga_condizioni_competenza.Converti_Euro2Lira(Me.lista_tassi_credito)
			End If
		End If
		' CMS rates follow the same steps as the two rate kinds above.
		If l_tipo_competenza = tipo_competenza.CMS Or l_tipo_competenza = -1 Then
			'pulisci eventuali bindinglist
			FlushCostiBindingLists(tipo_competenza.CMS)
			Flush_liste_costi(tipo_competenza.CMS)


			If Not IsNothing(Me.m_conto) Then
				For Each riga In Me.m_conto.lista_CMS
					Me.m_lista_CMS.Add(riga.Clone)
				Next
			End If

			If Me.m_tipo_valuta = VALUTA_LIRE AndAlso Me.m_lista_CMS.Count > 0 Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.lista_CMS)
			End If
		End If

	End Sub

	'importa fidi dal conto(prima della ridetermina)
	Public Sub Importa_fidi_da_conto(ByVal l_tipo_competenza As Object)
		' Rebuilds the credit-line list from a source chosen by the argument's runtime type: the
		' account's debit rates, the account's CMS rates, or a list of rows passed in. After
		' copying, it keeps one row per run of adjacent equal decorrenze and converts to lire when
		' needed. Any open fidi binding list is dropped first.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Importa_fidi_da_conto(): This object has been disposed.")
		End If

		Dim lt1 As Integer

		'rasserena
		Dim riga As riga_condizioni_competenza

		'pulisci eventuali bindinglist
		FlushFidiBindingList()
		Flush_lista_fidi()


		' Without an account nothing is imported and no type check is made, even when a list is
		' passed in.
		If Not IsNothing(Me.m_conto) Then
			' TypeOf on a boxed enum matches only a tipo_competenza value, so an Integer with the
			' same number goes to the error branch.
			If TypeOf (l_tipo_competenza) Is tipo_competenza AndAlso CType(l_tipo_competenza, tipo_competenza) = tipo_competenza.tasso_debito Then
				'crea
				For Each riga In Me.m_conto.lista_tassi_debito
					'aggingi
					Me.m_lista_fidi.Add(riga.Clone)
				Next
			ElseIf TypeOf (l_tipo_competenza) Is tipo_competenza AndAlso CType(l_tipo_competenza, tipo_competenza) = tipo_competenza.CMS Then
				'crea
				For Each riga In Me.m_conto.lista_CMS
					Me.m_lista_fidi.Add(riga.Clone)
				Next
			ElseIf TypeOf (l_tipo_competenza) Is List(Of riga_condizioni_competenza) Then
				For Each riga In CType(l_tipo_competenza, List(Of riga_condizioni_competenza))
					Me.m_lista_fidi.Add(riga.Clone)
				Next
			Else
				' Any other argument, tasso_credito included, ends here with an exception carrying
				' a bad-type message.
				Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Importa_fidi_da_conto(): bad or unknown competenza type.")
			End If


			'DEVO PURIFICARE LA LISTA DEI FIDI
			'selezione le righe con uguale decorrenza.
			' le rm dei precedenti;
			For lt1 = Me.m_lista_fidi.Count - 1 To 1 Step -1
				' Walking backwards keeps the indices valid after RemoveAt. With decorrenze [D1,
				' D1, D2], the pass at lt1 = 1 removes the second D1 and leaves [D1, D2]; the
				' first row of each run of adjacent equal decorrenze survives.
				If Me.m_lista_fidi(lt1).decorrenza = Me.m_lista_fidi(lt1 - 1).decorrenza Then
					Me.m_lista_fidi.RemoveAt(lt1)
				End If
			Next

			' The conversion runs after deduplication, only on the surviving rows.
			If Me.m_tipo_valuta = VALUTA_LIRE AndAlso Me.m_lista_fidi.Count > 0 Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_fidi)
			End If
		End If
	End Sub

	'e extra fido?
	Public Shared Function IsExtraFido(ByVal l_lista_fidi As List(Of riga_condizioni_competenza), ByVal l_data As Date, ByVal l_saldo As Long, Optional ByRef l_fido As Long = Long.MaxValue) As Boolean
		' Scans from the last row back to the first row whose decorrenza is on or before l_data,
		' so the rows must be in ascending decorrenza. l_fido receives that row's limite, and the
		' balance is extra-fido when it exceeds it. Example: rows (D1, 1000) and (D2, 500), a date
		' after D2 and saldo 700 give l_fido = 500 and True.
		Dim llt As Integer

		' A missing list returns False and leaves l_fido untouched.
		If IsNothing(l_lista_fidi) Then Return False

		For llt = l_lista_fidi.Count - 1 To 0 Step -1
			If l_data >= l_lista_fidi(llt).decorrenza Then
				'ho trovato il range
				l_fido = l_lista_fidi(llt).limite
				' A balance equal to the limit counts as within it.
				If l_saldo <= l_lista_fidi(llt).limite Then
					'NO
					Return False
				Else
					'SI
					Return True
				End If
			End If
		Next

		' non lo trovo, quindi passo!
		l_fido = Long.MaxValue
		' A date before every decorrenza, or an empty list, means no credit line applies: l_fido
		' is Long.MaxValue and the result is False.
		Return False
	End Function

#End Region

#Region " Procedure di pulitura liste di costi e conto (ridetermina) "

	'pulisci liste movimenti di storno (da aggiungere)
	Private Sub Flush_lista_storni()
		' Empties the working storni in place, keeping the same list object, so a list obtained
		' earlier through lista_storni is empty too.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Flush_lista_storni(): This object has been disposed.")
		End If

		Dim d As riga_movimenti

		If Not IsNothing(Me.m_lista_storni) Then
			If Me.m_lista_storni.Count > 0 Then
				For Each d In Me.m_lista_storni
					d = Nothing
				Next
				Me.m_lista_storni.Clear()
			End If
		End If
	End Sub

	'pulisci costi(prima della ridetermina
	Private Sub Flush_liste_costi(Optional ByVal l_tipo_competenza As tipo_competenza = -1)
		' Empties the selected working lists in place; the default -1 covers debit, credit and CMS
		' but never the fidi list, which has Flush_lista_fidi.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Flush_liste_costi(): This object has been disposed.")
		End If

		If l_tipo_competenza = tipo_competenza.tasso_debito Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_lista_tassi_debito) Then
				If Me.m_lista_tassi_debito.Count > 0 Then
					For Each ll In Me.m_lista_tassi_debito
						ll = Nothing
					Next
					Me.m_lista_tassi_debito.Clear()
				End If
			End If
		End If
		If l_tipo_competenza = tipo_competenza.tasso_credito Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_lista_tassi_credito) Then
				If Me.m_lista_tassi_credito.Count > 0 Then
					For Each ll In Me.m_lista_tassi_credito
						ll = Nothing
					Next
					Me.m_lista_tassi_credito.Clear()
				End If
			End If
		End If
		If l_tipo_competenza = tipo_competenza.CMS Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_lista_CMS) Then
				If Me.m_lista_CMS.Count > 0 Then
					For Each ll In Me.m_lista_CMS
						ll = Nothing
					Next
					Me.m_lista_CMS.Clear()
				End If
			End If
		End If

	End Sub

	'pulisci fidi (prima della ridetermina)
	Private Sub Flush_lista_fidi()
		' Empties the working fidi list in place, keeping the list object.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.Flush_lista_fidi(): This object has been disposed.")
		End If

		If Not IsNothing(Me.m_lista_fidi) Then
			If Me.m_lista_fidi.Count > 0 Then
				For Each ll In Me.m_lista_fidi
					ll = Nothing
				Next
				Me.m_lista_fidi.Clear()
			End If
		End If
	End Sub

	'pulisci bindinglist storni
	Public Sub FlushStorniBindingList()
		' Empties the storni binding list and drops the reference, so the next
		' GetStorniBindingList builds a new one and CommittStorniBindingList finds nothing to
		' commit.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.FlushStorniBindingList(): This object has been disposed.")
		End If

		Dim d As riga_movimenti

		If Not IsNothing(Me.m_storni_bindingList) Then
			If Me.m_storni_bindingList.Count > 0 Then
				For Each d In Me.m_storni_bindingList
					d = Nothing
				Next
				Me.m_storni_bindingList.Clear()
			End If
		End If

		Me.m_storni_bindingList = Nothing
	End Sub

	'pulisci bindinglist costi
	Public Sub FlushCostiBindingLists(Optional ByVal l_tipo_competenza As tipo_competenza = -1)
		' Drops the binding lists of the kinds selected as in Flush_liste_costi, with -1 meaning
		' all three.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.FlushCostiBindingLists(): This object has been disposed.")
		End If

		' Mono keeps the position of a grid still bound to a cleared list and moves the grid to a
		' row that is gone, so there the lists are only dropped (the next Use binds a new list).
		Dim svuota As Boolean = Not SU_MONO

		If l_tipo_competenza = tipo_competenza.tasso_debito Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_tassi_debito_bindingList) Then
				If Me.m_tassi_debito_bindingList.Count > 0 Then
					For Each ll In Me.m_tassi_debito_bindingList
						ll = Nothing
					Next
					If svuota Then Me.m_tassi_debito_bindingList.Clear()
				End If
			End If

			' The field is dropped whether or not the list was emptied, so a later commit skips
			' this kind.
			Me.m_tassi_debito_bindingList = Nothing
		End If

		If l_tipo_competenza = tipo_competenza.tasso_credito Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_tassi_credito_bindingList) Then
				If Me.m_tassi_credito_bindingList.Count > 0 Then
					For Each ll In Me.m_tassi_credito_bindingList
						ll = Nothing
					Next
					If svuota Then Me.m_tassi_credito_bindingList.Clear()
				End If
			End If

			Me.m_tassi_credito_bindingList = Nothing
		End If
		If l_tipo_competenza = tipo_competenza.CMS Or l_tipo_competenza = -1 Then
			If Not IsNothing(Me.m_CMS_bindingList) Then
				If Me.m_CMS_bindingList.Count > 0 Then
					For Each ll In Me.m_CMS_bindingList
						ll = Nothing
					Next
					If svuota Then Me.m_CMS_bindingList.Clear()
				End If
			End If

			Me.m_CMS_bindingList = Nothing
		End If

	End Sub

	'pulisci bindinglist fidi
	Public Sub FlushFidiBindingList()
		' Empties and drops the fidi binding list; CommittFidiBindingList then has nothing to
		' commit.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.FlushFidiBindingList(): This object has been disposed.")
		End If

		If Not IsNothing(Me.m_fidi_bindingList) Then
			If Me.m_fidi_bindingList.Count > 0 Then
				For Each ll In Me.m_fidi_bindingList
					ll = Nothing
				Next
				Me.m_fidi_bindingList.Clear()
			End If
		End If

		Me.m_fidi_bindingList = Nothing
	End Sub

#End Region

#Region " Procedure relative alle binding list "

	'Gettatrice binding list storni
	Public Function GetStorniBindingList() As MyBindingList(Of riga_movimenti)
		' Builds a new binding list of clones of the working storni, so edits stay separate from
		' the working list until CommittStorniBindingList copies them back. Any earlier binding
		' list is emptied and dropped first.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.GetStorniBindingList(): This object has been disposed.")
		End If

		Dim i As riga_movimenti

		FlushStorniBindingList()
		' When the working list is Nothing, the field stays Nothing after the flush and Nothing is
		' returned.
		If Not IsNothing(Me.m_lista_storni) Then
			Me.m_storni_bindingList = New MyBindingList(Of riga_movimenti)
			For Each i In Me.m_lista_storni
				Me.m_storni_bindingList.Add(i.Clone)
			Next
		End If


		Return Me.m_storni_bindingList
	End Function

	'Gettatrice binding list costi
	Public Function GetCostiBindingList(ByVal l_tipo As tipo_competenza) As MyBindingList(Of riga_condizioni_competenza)
		' Builds a binding list of clones for one cost kind after dropping that kind's previous
		' one; unlike the storni version, the binding list is always created, empty when the
		' working list is Nothing.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.GetCostiBindingList(): This object has been disposed.")
		End If

		Dim i As riga_condizioni_competenza

		FlushCostiBindingLists(l_tipo)
		Select Case l_tipo
			Case tipo_competenza.tasso_debito
				Me.m_tassi_debito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
				If Not IsNothing(Me.m_lista_tassi_debito) Then
					For Each i In Me.m_lista_tassi_debito
						Me.m_tassi_debito_bindingList.Add(i.Clone)
					Next
				End If

				Return Me.m_tassi_debito_bindingList
			Case tipo_competenza.tasso_credito
				Me.m_tassi_credito_bindingList = New MyBindingList(Of riga_condizioni_competenza)
				If Not IsNothing(Me.m_lista_tassi_credito) Then
					For Each i In Me.m_lista_tassi_credito
						Me.m_tassi_credito_bindingList.Add(i.Clone)
					Next
				End If

				Return Me.m_tassi_credito_bindingList
			Case tipo_competenza.CMS
				Me.m_CMS_bindingList = New MyBindingList(Of riga_condizioni_competenza)
				If Not IsNothing(Me.m_lista_CMS) Then
					For Each i In Me.m_lista_CMS
						Me.m_CMS_bindingList.Add(i.Clone)
					Next
				End If

				Return Me.m_CMS_bindingList
			Case Else
				' Fidi are not accepted here; they have GetFidiBindingList. An l_tipo of -1
				' reaches this branch only after FlushCostiBindingLists has dropped all three cost
				' binding lists.
				Throw New NotSupportedException("dati_ricalcolo.GetCostiBindingList(): Unknown cost type.")
		End Select


	End Function

	'Gettatrice binding list fidi
	Public Function GetFidiBindingList() As MyBindingList(Of riga_condizioni_competenza)
		' Builds a new binding list of clones of the working fidi, always created, empty when the
		' working list is Nothing.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.GetFidiBindingList(): This object has been disposed.")
		End If

		Dim i As riga_condizioni_competenza

		FlushFidiBindingList()

		Me.m_fidi_bindingList = New MyBindingList(Of riga_condizioni_competenza)
		If Not IsNothing(Me.m_lista_fidi) Then
			For Each i In Me.m_lista_fidi
				Me.m_fidi_bindingList.Add(i.Clone)
			Next
		End If

		Return Me.m_fidi_bindingList
	End Function

	'rilascia i dati inseriti in un Binding list relativi agli storni del conto, e portali nella lista
	Private Function CommittStorniBindingList() As Boolean
		' Replaces the working storni with clones of the edited rows, then sorts them with
		' ComparaMovimentiByDataOperazioneValuta and drops the binding list. Returns False and
		' changes nothing when no binding list is open.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.CommittStorniBindingList(): This object has been disposed.")
		End If

		'variabili
		Dim riga As riga_movimenti
		Dim output As Boolean

		output = False
		'protezioni
		If IsNothing(Me.m_storni_bindingList) Then
			'niente da fare
			Return False
		End If

		'pulischi la lista movimenti corrente
		Flush_lista_storni()

		'assegno settaggio
		For Each riga In Me.m_storni_bindingList
			' The disponibilità date is recomputed from riga.data, riga.valuta and
			' riga.descrizione on the edited row before Clone is taken.
			riga.SetNonEditableData(riga_movimenti.CalcolaDataDisponibilità(riga.data, riga.valuta, riga.descrizione))

			Me.m_lista_storni.Add(riga.Clone)
		Next

		' Rows are sorted after all are added, so entry order in the grid does not matter.
		Me.m_lista_storni.Sort(AddressOf comparatore.ComparaMovimentiByDataOperazioneValuta)

		output = True

		FlushStorniBindingList()

		Return output
	End Function

	'rilascia i dati inseriti in un Binding list relativi ai costi del conto, e portali nelle liste
	Private Function CommittCostiBindingLists() As Boolean
		' Commits whichever of the three cost binding lists are open and drops them all
		' afterwards. Returns True when at least one was committed and False, with nothing
		' changed, when none is open.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.CommittCostiBindingLists(): This object has been disposed.")
		End If

		'variabili
		Dim riga As riga_condizioni_competenza
		Dim output As Boolean

		output = False
		'protezioni
		If IsNothing(Me.m_tassi_debito_bindingList) And _
			IsNothing(Me.m_tassi_credito_bindingList) And _
			IsNothing(Me.m_CMS_bindingList) Then
			'niente da fare
			Return False
		End If

		'pulischi le liste costi corrente
		Flush_liste_costi()

		'assegno settaggio
		If Not IsNothing(Me.m_tassi_debito_bindingList) Then
			' Flush_liste_costi() above, with its default, emptied all three working lists; only
			' kinds with an open binding list are refilled here. Each row's tipo is set to the
			' list's kind before cloning.
			For Each riga In Me.m_tassi_debito_bindingList
				riga.tipo = tipo_competenza.tasso_debito
				Me.m_lista_tassi_debito.Add(riga.Clone)
			Next
			' Sorted with ComparaCostiByDecorrenzaLimite, whatever order the rows were entered in.
			Me.m_lista_tassi_debito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
			output = True
		End If
		If Not IsNothing(Me.m_tassi_credito_bindingList) Then
			For Each riga In Me.m_tassi_credito_bindingList
				riga.tipo = tipo_competenza.tasso_credito
				Me.m_lista_tassi_credito.Add(riga.Clone)
			Next
			Me.m_lista_tassi_credito.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
			output = True
		End If
		If Not IsNothing(Me.m_CMS_bindingList) Then
			For Each riga In Me.m_CMS_bindingList
				riga.tipo = tipo_competenza.CMS
				Me.m_lista_CMS.Add(riga.Clone)
			Next
			Me.m_lista_CMS.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
			output = True
		End If

		FlushCostiBindingLists()

		Return output
	End Function

	'rilascia i dati inseriti in un Binding list relativi ai fidi, e portali nella lista
	Private Function CommittFidiBindingList() As Boolean
		' Replaces the working fidi with clones of the edited rows and sorts them; returns False
		' when no binding list is open.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.CommittFidiBindingList(): This object has been disposed.")
		End If

		'variabili
		Dim riga As riga_condizioni_competenza
		Dim output As Boolean

		output = False
		'protezioni
		If IsNothing(Me.m_fidi_bindingList) Then
			'niente da fare
			Return False
		End If

		'pulischi le liste fidi corrente
		Flush_lista_fidi()

		'assegno settaggio
		If Not IsNothing(Me.m_fidi_bindingList) Then
			For Each riga In Me.m_fidi_bindingList
				' Fidi rows are given tipo -1, a value outside the three cost kinds.
				riga.tipo = -1
				Me.m_lista_fidi.Add(riga.Clone)
			Next
			' The sort gives IsExtraFido the ascending order its backward scan needs.
			Me.m_lista_fidi.Sort(AddressOf comparatore.ComparaCostiByDecorrenzaLimite)
			output = True
		End If

		FlushFidiBindingList()

		Return output
	End Function


#End Region

#Region " Procedure di passaggio dati e valuta (ridetermina) "

	'rilascia i dati inseriti (passati come argomenti) nelle variabili membro
	Public Function CommittData(ByVal lvaluta As Byte, _
			ByVal lordinamento_data As tipo_ordinamento_data, _
			ByVal lsaldi_disponibili As tipo_saldi_disponibili, _
			ByVal lcreditori_liquidazione As tipo_liquidazione_antergata, _
			ByVal ldebitori_liquidazione As tipo_liquidazione_antergata, _
			ByVal lCMS_liquidazione As tipo_liquidazione_antergata, _
			ByVal lsaldi_CMS As tipo_saldi_CMS, _
			ByVal lante_creditori As tipo_capitalizzazione, _
			ByVal lante_debitori As tipo_capitalizzazione, _
			ByVal lante_CMS As tipo_capitalizzazione, _
			ByVal lante_spese As tipo_capitalizzazione, _
			ByVal lsoglia_creditori As Date, _
			ByVal lsoglia_debitori As Date, _
			ByVal lsoglia_CMS As Date, _
			ByVal lsoglia_spese As Date, _
			ByVal lpost_creditori As tipo_capitalizzazione, _
			ByVal lpost_debitori As tipo_capitalizzazione, _
			ByVal lpost_CMS As tipo_capitalizzazione, _
			ByVal lpost_spese As tipo_capitalizzazione, _
			ByVal lante_periodo_CMS As tipo_capitalizzazione, _
			ByVal lpost_periodo_CMS As tipo_capitalizzazione, _
			ByVal lricalc_capital_var_creditori As Boolean, _
			ByVal lricalc_capital_var_debitori As Boolean, _
			ByVal lricalc_capital_var_CMS As Boolean, _
			ByVal lricalc_capital_var_spese As Boolean, _
			ByVal lcalcolo_creditori As tipo_calcolo_creditori, _
			ByVal laliquota_creditori_trimestre As Boolean, _
			ByVal ltipo_rimessa_creditori As tipo_rimessa, _
			ByVal lrimessa_prescritto As tipo_rimessa_pagata_prescritto, _
			ByVal lrimessa_decennio As tipo_rimessa_pagata_decennio, _
			ByVal lpaga_debitori As Boolean, _
			ByVal lpaga_CMS As Boolean, _
			ByVal lpaga_spese As Boolean, _
			ByVal lapplica_rettifiche As Boolean, _
			ByVal lcap_semplice_2013 As Boolean, _
			ByVal lcap_annuale_TUB As Boolean, _
			ByVal lricalcolo_ex_sentenza As Boolean, _
			ByVal ldata_prescrizione As Date, _
			ByVal lutilizza_saldo As tipo_utilizza_saldo, _
			ByVal lscansione_competenze As tipo_scansione_competenze, _
			ByVal lridetermina_fido_inferiore As Boolean, _
			ByVal labilita_controllo_rettifiche As Boolean, _
			ByVal lpos_extrafido_rettificato As tipo_posizione_extra_rettificato) As Boolean
		' Applies every setting passed in and commits the open binding lists. Returns True only
		' when all three commits return True, that is when storni, at least one cost kind and fidi
		' all had binding lists open; the settings are applied either way.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.CommittData(): This object has been disposed.")
		End If

		Dim l_riconvertito As Boolean

		'scrivi le variabili membro con i valori passati
		Me.m_tipo_valuta = lvaluta
		' m_tipo_valuta was just set by plain assignment, without converting any list;
		' CambiaValuta is the method that converts amounts.
		Me.m_ordinamento_data = lordinamento_data
		Me.m_ordinamento_disponibili = lsaldi_disponibili

		' VB's And does not short-circuit, so each commit runs even after an earlier one returned
		' False; changing this to AndAlso would leave later binding lists uncommitted.
		l_riconvertito = Me.CommittStorniBindingList
		l_riconvertito = l_riconvertito And Me.CommittCostiBindingLists
		l_riconvertito = l_riconvertito And Me.CommittFidiBindingList

		Me.m_liquidazione_creditori = lcreditori_liquidazione
		Me.m_liquidazione_debitori = ldebitori_liquidazione
		Me.m_liquidazione_CMS = lCMS_liquidazione
		Me.m_saldi_CMS = lsaldi_CMS

		Me.m_ante_debitori = lante_debitori
		Me.m_ante_creditori = lante_creditori
		Me.m_ante_CMS = lante_CMS
		Me.m_ante_spese = lante_spese
		Me.m_soglia_debitori = lsoglia_debitori
		Me.m_soglia_creditori = lsoglia_creditori
		Me.m_soglia_CMS = lsoglia_CMS
		Me.m_soglia_spese = lsoglia_spese
		Me.m_post_debitori = lpost_debitori
		Me.m_post_creditori = lpost_creditori
		Me.m_post_CMS = lpost_CMS
		Me.m_post_spese = lpost_spese
		Me.m_ante_periodo_CMS = lante_periodo_CMS
		Me.m_post_periodo_CMS = lpost_periodo_CMS
		Me.m_capital_variazione_creditori = lricalc_capital_var_creditori
		Me.m_capital_variazione_debitori = lricalc_capital_var_debitori
		Me.m_capital_variazione_CMS = lricalc_capital_var_CMS
		Me.m_capital_variazione_spese = lricalc_capital_var_spese

		Me.m_calcolo_creditori = lcalcolo_creditori

		Me.m_aliquota_creditori_trimestre = laliquota_creditori_trimestre

		Me.m_tipo_rimessa_creditori = ltipo_rimessa_creditori

		Me.m_rimessa_prescritto = lrimessa_prescritto
		Me.m_rimessa_decennio = lrimessa_decennio

		Me.m_paga_debitori = lpaga_debitori
		Me.m_paga_CMS = lpaga_CMS
		Me.m_paga_spese = lpaga_spese

		Me.m_applica_rettifiche = lapplica_rettifiche

		Me.m_cap_semplice_2013 = lcap_semplice_2013
		Me.m_cap_annuale_TUB = lcap_annuale_TUB

		Me.m_ricalcolo_ex_sentenza = lricalcolo_ex_sentenza

		Me.m_data_prescrizione = ldata_prescrizione
		Me.m_utilizza_saldo = lutilizza_saldo

		Me.m_scansione_competenze = lscansione_competenze

		Me.m_ridetermina_fido_inferiore = lridetermina_fido_inferiore
		Me.m_abilita_controllo_rettifiche = labilita_controllo_rettifiche

		Me.m_pos_extrafido_rettificato = lpos_extrafido_rettificato

		Return l_riconvertito
	End Function

	'Gestore aggiornamento lista movimenti per conversione di valuta
	Public Function CambiaValuta() As Boolean
		' Converts every working list in place between lire and euro, based on the current
		' currency, and then flips m_tipo_valuta, so a second call converts back. Returns True in
		' every case.
		If Me.disposed Then
			Throw New ObjectDisposedException(Me.GetType.ToString, "dati_ricalcolo.CambiaValuta(): This object has been disposed.")
		End If

		' Movement rows use riga_movimenti's converters.
		If Me.m_tipo_valuta = VALUTA_LIRE Then
			'conversione LIRE - > EURO
			If Not IsNothing(Me.m_lista_storni) Then
				riga_movimenti.Converti_Lira2Euro(Me.m_lista_storni)
			End If
		Else
			'conversione EURO -> LIRE
			If Not IsNothing(Me.m_lista_storni) Then
				riga_movimenti.Converti_Euro2Lira(Me.m_lista_storni)
			End If
		End If

		' Rate and fidi rows use riga_condizioni_competenza's converters, list by list, skipping
		' any that is Nothing.
		If Me.m_tipo_valuta = VALUTA_LIRE Then
			'converti da lire in euro

			If Not IsNothing(Me.m_lista_tassi_debito) Then
				riga_condizioni_competenza.Converti_Lira2Euro(Me.m_lista_tassi_debito)
			End If

			If Not IsNothing(Me.m_lista_tassi_credito) Then
				riga_condizioni_competenza.Converti_Lira2Euro(Me.m_lista_tassi_credito)
			End If

			If Not IsNothing(Me.m_lista_CMS) Then
				riga_condizioni_competenza.Converti_Lira2Euro(Me.m_lista_CMS)
			End If

			If Not IsNothing(Me.m_lista_fidi) Then
				riga_condizioni_competenza.Converti_Lira2Euro(Me.m_lista_fidi)
			End If

		Else
			'converti da euro in lire

			If Not IsNothing(Me.m_lista_tassi_debito) Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_tassi_debito)
			End If

			If Not IsNothing(Me.m_lista_tassi_credito) Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_tassi_credito)
			End If

			If Not IsNothing(Me.m_lista_CMS) Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_CMS)
			End If

			If Not IsNothing(Me.m_lista_fidi) Then
				riga_condizioni_competenza.Converti_Euro2Lira(Me.m_lista_fidi)
			End If
		End If

		' The flip comes after the conversions because the branches above read the old value.
		If Me.m_tipo_valuta = VALUTA_LIRE Then
			Me.m_tipo_valuta = VALUTA_EURO
		ElseIf Me.m_tipo_valuta = VALUTA_EURO Then
			Me.m_tipo_valuta = VALUTA_LIRE
		End If

		Return True
	End Function

	'pulisci colonne e righe della griglia
	Public Shared Sub Pulisci_Griglia(ByVal l_DataGrid As DataGridView)
		' Disposes each row and column object and then clears both collections; a Nothing grid is
		' ignored.
		Dim mRighe As DataGridViewRow
		Dim mColonne As DataGridViewColumn

		'protezione
		If IsNothing(l_DataGrid) Then
			Return
		End If

		'rimozione righe
		If l_DataGrid.Rows.Count > 0 Then
			For Each mRighe In l_DataGrid.Rows
				mRighe.Dispose()
			Next
			l_DataGrid.Rows.Clear()
		End If

		If l_DataGrid.Columns.Count > 0 Then
			For Each mColonne In l_DataGrid.Columns
				mColonne.Dispose()
			Next
			l_DataGrid.Columns.Clear()
		End If
	End Sub

	'Aggiornamento Griglia periodicità dati
	Public Shared Sub AggiornaGrigliaPeriodicità(ByVal l_DataGrid As DataGridView, _
			ByVal lista_periodi_Creditori As List(Of dati_periodo), _
			ByVal lista_periodi_Debitori As List(Of dati_periodo), _
			ByVal lista_periodi_CMS As List(Of dati_periodo), _
			ByVal lista_periodi_Spese As List(Of dati_periodo), _
			ByVal ANNO_START As Integer, ByVal QUARTO_START As Byte, _
			ByVal ANNO_END As Integer, ByVal QUARTO_END As Byte)

		' Fills a read-only grid with one row per quarter from the start to the end quarter. For
		' credit interest, debit interest, CMS and expenses, each row shows the period in force:
		' its start date, end date and capitalization date. Column 0 holds the quarter label, and
		' each kind uses a four-column block starting at 1, 5, 9 and 13, of which the last three
		' columns are filled.
		Dim indice_creditori As Integer
		' Each index is 1 when its list is missing or empty, and 0 otherwise.
		If Not IsNothing(lista_periodi_Creditori) AndAlso Not lista_periodi_Creditori.Count = 0 Then
			indice_creditori = 0
		Else
			indice_creditori = 1
		End If
		Dim indice_debitori As Integer
		If Not IsNothing(lista_periodi_Debitori) AndAlso Not lista_periodi_Debitori.Count = 0 Then
			indice_debitori = 0
		Else
			indice_debitori = 1
		End If
		Dim indice_CMS As Integer
		If Not IsNothing(lista_periodi_CMS) AndAlso Not lista_periodi_CMS.Count = 0 Then
			indice_CMS = 0
		Else
			indice_CMS = 1
		End If
		Dim indice_spese As Integer
		If Not IsNothing(lista_periodi_Spese) AndAlso Not lista_periodi_Spese.Count = 0 Then
			indice_spese = 0
		Else
			indice_spese = 1
		End If

		' This is Integer And: 1 And 1 And 1 And 1 is 1, which is True, while any 0 gives 0. The
		' message appears only when all four lists are missing or empty.
		If indice_creditori And indice_debitori And indice_CMS And indice_spese Then
			MsgBox("Per visualizzare la tabella delle periodicità è necessario aggiornare almeno una volta " & _
					"il conto storico ovvero effettuare un calcolo bancario o un ricalcolo.", MsgBoxStyle.Exclamation, MSG0x0000)
			Return
		End If

		Dim ALLINEAMENTO_DEFAULT As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter


		Dim j, i, ANNO, QUARTO As Integer
		Dim p1 As Boolean
		Dim COLONNE_TOTALI As Integer

		'protezzione
		If IsNothing(l_DataGrid) Then
			Return
		End If

		'' rimozione righe
		Call Pulisci_Griglia(l_DataGrid)

		With l_DataGrid
			.ReadOnly = True
			.AllowDrop = True
			.ForeColor = Color.Black
			.AllowUserToAddRows = False
			.AllowUserToDeleteRows = False
			.AllowUserToOrderColumns = False
			.AllowUserToResizeColumns = True
			.AllowUserToResizeRows = False
			.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
			.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
			.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
			.RowHeadersVisible = False
			.EditMode = DataGridViewEditMode.EditProgrammatically
			.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
			.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
			.AutoGenerateColumns = False
			.ShowCellErrors = True
			.ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
			.DefaultCellStyle.WrapMode = DataGridViewTriState.True
		End With

		' 17 columns: the label column plus four blocks of four.
		COLONNE_TOTALI = 17

		Dim nuovo_elemento As DataGridViewTextBoxColumn
		For j = 1 To COLONNE_TOTALI
			nuovo_elemento = New DataGridViewTextBoxColumn
			nuovo_elemento.SortMode = DataGridViewColumnSortMode.NotSortable

			' Columns 2, 6, 10 and 14, the first date column of each block, get width 10; the
			' others get 80.
			If j = 2 Or j = 6 Or j = 10 Or j = 14 Then
				nuovo_elemento.Width = 10
				nuovo_elemento.MinimumWidth = 10
			Else
				nuovo_elemento.Width = 80
				nuovo_elemento.MinimumWidth = 80
			End If

			l_DataGrid.Columns.Add(nuovo_elemento)

			nuovo_elemento = Nothing
		Next

		'AGGIUNGI
		l_DataGrid.Rows.Add()

		' PRIMA RIGA
		i = 0

		'PRIMA RIGA
		j = 3
		' Row 0 puts the kind titles above each block's end-date column: 3, 7, 11 and 15.
		ALLINEAMENTO_DEFAULT = DataGridViewContentAlignment.MiddleCenter
		l_DataGrid.Rows(i).Cells(j).Value = "INT. CRED."
		l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
		j = j + 4
		l_DataGrid.Rows(i).Cells(j).Value = "INT. DEB."
		l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
		j = j + 4
		l_DataGrid.Rows(i).Cells(j).Value = "CMS"
		l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
		j = j + 4
		l_DataGrid.Rows(i).Cells(j).Value = "SPESE"
		l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

		' AGGIUNGI
		l_DataGrid.Rows.Add()

		'SECONDA RIGA
		i = 1
		' DEFAULT COLONNA PRIMA
		j = 0
		l_DataGrid.Rows(i).Cells(j).Value = "TRIMESTRE"
		l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
		' Row 1 labels each block's three date columns: 2+4k, 3+4k and 4+4k, for k from 0 to 3.
		For lt1 = 0 To 3
			j = 2 + lt1 * 4
			l_DataGrid.Rows(i).Cells(j).Value = "INIZIO"
			l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
			j = j + 1
			l_DataGrid.Rows(i).Cells(j).Value = "FINE"
			l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
			j = j + 1
			l_DataGrid.Rows(i).Cells(j).Value = "CAPITAL."
			l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
		Next

		' QUI BISOGNA AVANZARE per arrivare al punto dove i periodi si riferiscono
		Dim lcrr, ldbb, lcms, lspe As Integer
		' Each index is moved past periods that end before the start quarter, so the first data
		' row shows the period in force at the start.
		lcrr = 0
		While Not IsNothing(lista_periodi_Creditori) AndAlso lcrr < lista_periodi_Creditori.Count
			If comparatore.ComparaPeriodi(lista_periodi_Creditori(lcrr).anno_finale, lista_periodi_Creditori(lcrr).quarto_finale, ANNO_START, QUARTO_START) >= 0 Then
				Exit While
			End If
			lcrr = lcrr + 1
		End While
		ldbb = 0
		While Not IsNothing(lista_periodi_Debitori) AndAlso ldbb < lista_periodi_Debitori.Count
			If comparatore.ComparaPeriodi(lista_periodi_Debitori(ldbb).anno_finale, lista_periodi_Debitori(ldbb).quarto_finale, ANNO_START, QUARTO_START) >= 0 Then
				Exit While
			End If
			ldbb = ldbb + 1
		End While
		lcms = 0
		While Not IsNothing(lista_periodi_CMS) AndAlso lcms < lista_periodi_CMS.Count
			If comparatore.ComparaPeriodi(lista_periodi_CMS(lcms).anno_finale, lista_periodi_CMS(lcms).quarto_finale, ANNO_START, QUARTO_START) >= 0 Then
				Exit While
			End If
			lcms = lcms + 1
		End While
		lspe = 0
		While Not IsNothing(lista_periodi_Spese) AndAlso lspe < lista_periodi_Spese.Count
			If comparatore.ComparaPeriodi(lista_periodi_Spese(lspe).anno_finale, lista_periodi_Spese(lspe).quarto_finale, ANNO_START, QUARTO_START) >= 0 Then
				Exit While
			End If
			lspe = lspe + 1
		End While

		' ANNO counts years from ANNO_OFFSET and QUARTO runs from 0 to 3, so ANNO + ANNO_OFFSET
		' and QUARTO + 1 give the year and quarter that are compared with the end bounds.
		ANNO = ANNO_START - ANNO_OFFSET
		QUARTO = QUARTO_START - 1
		p1 = True
		' The loop continues while the previous pass found a period in some list and the current
		' quarter is not past ANNO_END and QUARTO_END.
		While p1 And _
			(ANNO + ANNO_OFFSET < ANNO_END Or _
			(ANNO + ANNO_OFFSET = ANNO_END And QUARTO + 1 <= QUARTO_END))

			' p1 is reset here and set again by any kind that still has a period, so the loop
			' stops once all four lists are used up.
			p1 = False
			''''''''''''''''''''''''''''''''''''''''
			' AGGIUNGI
			l_DataGrid.Rows.Add()

			' i starts at 1, so data rows begin at row 2. The row is added before any list is
			' checked; when no list has a period left, it stays empty and the loop ends.
			i = i + 1
			'3 colonne per capitalizzazioni e LIQUIDAZIONI
			j = 0
			' inserisci crediti
			If Not IsNothing(lista_periodi_Creditori) AndAlso lcrr < lista_periodi_Creditori.Count Then
				p1 = True
				j = j + 2
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_inizio_solare(lista_periodi_Creditori(lcrr).anno_iniziale, lista_periodi_Creditori(lcrr).quarto_iniziale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_fine_solare(lista_periodi_Creditori(lcrr).anno_finale, lista_periodi_Creditori(lcrr).quarto_finale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				' A forced_date later than New Date(0), the default, is shown instead of the
				' computed date; Definisci_periodi sets one for debit interest under the TUB rule.
				If lista_periodi_Creditori(lcrr).forced_date > New Date(0) Then
					l_DataGrid.Rows(i).Cells(j).Value = lista_periodi_Creditori(lcrr).forced_date.ToString(DTFI.ShortDatePattern)
				Else
					' Otherwise the date comes from calcolatore_banca.data_fine_capitalizzazione
					' for the period's capitalization year and quarter.
					l_DataGrid.Rows(i).Cells(j).Value = calcolatore_banca.data_fine_capitalizzazione(lista_periodi_Creditori(lcrr).anno_capital, lista_periodi_Creditori(lcrr).quarto_capital).ToString(DTFI.ShortDatePattern)
				End If
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				'avvia avanzamento
				If comparatore.ComparaPeriodi(ANNO + ANNO_OFFSET, QUARTO + 1, lista_periodi_Creditori(lcrr).anno_finale, lista_periodi_Creditori(lcrr).quarto_finale) >= 0 Then
					lcrr = lcrr + 1
				End If
			End If
			' inserisci debiti
			j = 4
			' j starts at 4, so j + 2 lands on column 6, the debit block's first date column.
			If Not IsNothing(lista_periodi_Debitori) AndAlso ldbb < lista_periodi_Debitori.Count Then
				p1 = True
				j = j + 2
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_inizio_solare(lista_periodi_Debitori(ldbb).anno_iniziale, lista_periodi_Debitori(ldbb).quarto_iniziale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_fine_solare(lista_periodi_Debitori(ldbb).anno_finale, lista_periodi_Debitori(ldbb).quarto_finale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				If lista_periodi_Debitori(ldbb).forced_date > New Date(0) Then
					l_DataGrid.Rows(i).Cells(j).Value = lista_periodi_Debitori(ldbb).forced_date.ToString(DTFI.ShortDatePattern)
				Else
					l_DataGrid.Rows(i).Cells(j).Value = calcolatore_banca.data_fine_capitalizzazione(lista_periodi_Debitori(ldbb).anno_capital, lista_periodi_Debitori(ldbb).quarto_capital).ToString(DTFI.ShortDatePattern)
				End If
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				'avvia avanzamento
				If comparatore.ComparaPeriodi(ANNO + ANNO_OFFSET, QUARTO + 1, lista_periodi_Debitori(ldbb).anno_finale, lista_periodi_Debitori(ldbb).quarto_finale) >= 0 Then
					ldbb = ldbb + 1
				End If
			End If
			' inserisci CMS
			j = 8
			' CMS and expense periods ignore forced_date and always show the computed
			' capitalization date.
			If Not IsNothing(lista_periodi_CMS) AndAlso lcms < lista_periodi_CMS.Count Then
				p1 = True
				j = j + 2
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_inizio_solare(lista_periodi_CMS(lcms).anno_iniziale, lista_periodi_CMS(lcms).quarto_iniziale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_fine_solare(lista_periodi_CMS(lcms).anno_finale, lista_periodi_CMS(lcms).quarto_finale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = calcolatore_banca.data_fine_capitalizzazione(lista_periodi_CMS(lcms).anno_capital, lista_periodi_CMS(lcms).quarto_capital).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				'avvia avanzamento
				If comparatore.ComparaPeriodi(ANNO + ANNO_OFFSET, QUARTO + 1, lista_periodi_CMS(lcms).anno_finale, lista_periodi_CMS(lcms).quarto_finale) >= 0 Then
					lcms = lcms + 1
				End If
			End If
			' inserisci spese
			j = 12
			If Not IsNothing(lista_periodi_Spese) AndAlso lspe < lista_periodi_Spese.Count Then
				p1 = True
				j = j + 2
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_inizio_solare(lista_periodi_Spese(lspe).anno_iniziale, lista_periodi_Spese(lspe).quarto_iniziale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = dati_trimestre.data_fine_solare(lista_periodi_Spese(lspe).anno_finale, lista_periodi_Spese(lspe).quarto_finale).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				j = j + 1
				l_DataGrid.Rows(i).Cells(j).Value = calcolatore_banca.data_fine_capitalizzazione(lista_periodi_Spese(lspe).anno_capital, lista_periodi_Spese(lspe).quarto_capital).ToString(DTFI.ShortDatePattern)
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT

				'avvia avanzamento
				If comparatore.ComparaPeriodi(ANNO + ANNO_OFFSET, QUARTO + 1, lista_periodi_Spese(lspe).anno_finale, lista_periodi_Spese(lspe).quarto_finale) >= 0 Then
					lspe = lspe + 1
				End If
			End If

			If p1 Then
				j = 0
				' The label is quarter-year: for QUARTO = 2 and calendar year Y it reads 3-Y; it
				' is written only when some kind had a period.
				l_DataGrid.Rows(i).Cells(j).Value = (QUARTO + 1).ToString & "-" & (ANNO + ANNO_OFFSET).ToString
				l_DataGrid.Rows(i).Cells(j).Style.Alignment = ALLINEAMENTO_DEFAULT
			End If

			' Moves one quarter ahead, rolling QUARTO from 3 back to 0 and incrementing ANNO.
			QUARTO = QUARTO + 1
			If QUARTO > 3 Then
				ANNO = ANNO + 1
				QUARTO = 0
			End If

		End While

	End Sub

#End Region

#Region " Etichette variabili "

	''' <summary>
	''' Returns the display labels of all tipo_capitalizzazione members in Enum.GetValues order,
	''' which is ascending by value; the positions match those tipo_capitalizzazione_TryParse
	''' assigns when it matches by name or label.
	''' </summary>
	Public Shared Function elenco_tipo_capitalizzazione() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_capitalizzazione))

		' The array length is GetUpperBound + 1, the member count. capitalizzazione2stringa throws
		' for a member without a label, so an enum member added without a label breaks this list.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(capitalizzazione2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	'descrizione dei vari tipi di capitalizzazione
	Public Shared Function capitalizzazione2stringa(ByVal l_capitalizzazione As tipo_capitalizzazione) As String
		' Maps the three modes to their Italian labels; any other value throws
		' NotSupportedException.
		If l_capitalizzazione = tipo_capitalizzazione.semplice Then
			Return "Semplice"
		ElseIf l_capitalizzazione = tipo_capitalizzazione.trimestrale Then
			Return "Trimestrale"
		ElseIf l_capitalizzazione = tipo_capitalizzazione.annuale Then
			Return "Annuale"
		Else
			Throw New NotSupportedException("dati_ricalcolo.capitalizzazione2stringa(): Unknown capitalizzazione type.")
		End If
	End Function

	'ritrasforma stringa in tipo
	Public Shared Function tipo_capitalizzazione_TryParse(ByVal instr As String, ByRef descrizione As tipo_capitalizzazione) As Boolean
		' Accepts a number, then a member name or a label, ignoring case for names and labels. A
		' number is stored directly when it lies between 0 and member count minus 1; a number out
		' of range returns False without trying names. A name or label match stores the member's
		' position, so '2', 'annuale' and 'Annuale' are all accepted.
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_capitalizzazione))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		' i is the member's position in arr, and it is the value stored on a match.
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(capitalizzazione2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	''' <summary>
	''' Same construction for tipo_ordinamento_data, in the same order its TryParse uses.
	''' </summary>
	Public Shared Function elenco_tipo_ordinamento_data() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_ordinamento_data))

		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(tipo_ordinamento_data2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	'descrizione dei vari tipi di ordinamento data
	Public Shared Function tipo_ordinamento_data2stringa(ByVal l_ordinamento_data As tipo_ordinamento_data) As String
		' Three date orders, labelled for the interface; any other value throws.
		If l_ordinamento_data = tipo_ordinamento_data.data_valuta Then
			Return "Data valuta"
		ElseIf l_ordinamento_data = tipo_ordinamento_data.data_disponibilità Then
			Return "Data disponibilità"
		ElseIf l_ordinamento_data = tipo_ordinamento_data.data_operazione Then
			Return "Data operazione"
		Else
			Throw New NotSupportedException("dati_ricalcolo.tipo_data_capitalizzazione2stringa(): Unknown capitalizzazione type.")
		End If
	End Function

	'ritrasforma stringa in tipo
	Public Shared Function tipo_ordinamento_data_TryParse(ByVal instr As String, ByRef descrizione As tipo_ordinamento_data) As Boolean
		' Same three-way parse; Load uses it for the second line of the block, so a saved integer,
		' an enum name such as data_valuta, or a label such as Data valuta all load.
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_ordinamento_data))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(tipo_ordinamento_data2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	'rimessa movimenti per pagamento anno 10 prescritto
	Public Shared Function elenco_rimessa_pagata_prescritta() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_rimessa_pagata_prescritto))

		' Same construction for tipo_rimessa_pagata_prescritto; rimessa_prescritta2stringa
		' supplies every label.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(rimessa_prescritta2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	'descrizione dei vari tipi di rimessa pagata prescritta
	Public Shared Function rimessa_prescritta2stringa(ByVal l_tipo As tipo_rimessa_pagata_prescritto) As String
		' Four labels, bank or recalculation-only, each extra-fido or intra/extra-fido; any other
		' value throws.
		If l_tipo = tipo_rimessa_pagata_prescritto.banca_extra Then
			Return "Banca extra fido"
		ElseIf l_tipo = tipo_rimessa_pagata_prescritto.banca_tutto Then
			Return "Banca intra/extra fido"
		ElseIf l_tipo = tipo_rimessa_pagata_prescritto.ricalcolo_extra Then
			Return "Solo ricalcolo extra fido"
		ElseIf l_tipo = tipo_rimessa_pagata_prescritto.ricalcolo_tutto Then
			Return "Solo ricalcolo intra/extra fido"
		Else
			Throw New NotSupportedException("dati_ricalcolo.rimessa_prescritta2stringa(): Unknown tipo rimessa pagata prescritta type.")
		End If
	End Function

	'ritrasforma stringa in tipo
	Public Shared Function tipo_rimessa_prescritta_TryParse(ByVal instr As String, ByRef descrizione As tipo_rimessa_pagata_prescritto) As Boolean
		' Load uses it for the prescribed-period rimessa, the third line after the movements date;
		' Save writes an integer or an enum name.
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_rimessa_pagata_prescritto))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(rimessa_prescritta2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	'rimessa movimenti per pagamento della decennalita
	Public Shared Function elenco_rimessa_pagata_decennio() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_rimessa_pagata_decennio))

		' Same construction for tipo_rimessa_pagata_decennio.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(rimessa_decennio2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	'descrizione dei vari tipi di rimessa pagata nel decennio
	Public Shared Function rimessa_decennio2stringa(ByVal l_tipo As tipo_rimessa_pagata_decennio) As String
		' Three labels; niente, the constructor default, is shown as Niente.
		If l_tipo = tipo_rimessa_pagata_decennio.niente Then
			Return "Niente"
		ElseIf l_tipo = tipo_rimessa_pagata_decennio.ricalcolo_extra Then
			Return "Ricalcolate extra fido"
		ElseIf l_tipo = tipo_rimessa_pagata_decennio.ricalcolo_tutto Then
			Return "Ricalcolate intra/extra fido"
		Else
			Throw New NotSupportedException("dati_ricalcolo.rimessa_decennio2stringa(): Unknown tipo rimessa pagata decennio type.")
		End If
	End Function

	'ritrasforma stringa in tipo
	Public Shared Function tipo_rimessa_decennio_TryParse(ByVal instr As String, ByRef descrizione As tipo_rimessa_pagata_decennio) As Boolean
		' Load uses it for the last-decade rimessa, the line after the prescribed-period one.
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_rimessa_pagata_decennio))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(rimessa_decennio2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	''' <summary>
	''' Same construction for tipo_calcolo_creditori.
	''' </summary>
	Public Shared Function elenco_calcolo_creditori() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_calcolo_creditori))

		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(calcolo_creditori2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	'descrizione dei vari tipi di calcolo creditori
	Public Shared Function calcolo_creditori2stringa(ByVal l_tipo As tipo_calcolo_creditori) As String
		' Three labels for how credit interest is taken; any other value throws.
		If l_tipo = tipo_calcolo_creditori.ricalcolati Then
			Return "Determinati in ricalcolo"
		ElseIf l_tipo = tipo_calcolo_creditori.banca_ricapitalizzati Then
			Return "Originari banca ricapitalizzati"
		ElseIf l_tipo = tipo_calcolo_creditori.banca_mantenuti Then
			Return "Mantenuti nel conto banca"
		Else
			Throw New NotSupportedException("dati_ricalcolo.calcolo_creditori2stringa(): Unknown tipo rimessa pagata decennio type.")
		End If
	End Function

	'ritrasforma stringa in tipo
	Public Shared Function tipo_calcolo_creditori_TryParse(ByVal instr As String, ByRef descrizione As tipo_calcolo_creditori) As Boolean
		' Load uses it for the third line of the block, right after ordinamento_data.
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_calcolo_creditori))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(calcolo_creditori2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	'stringa interfaccia periodicità analitica di calcolo
	Public Shared Function elenco_tipo_saldi_disponibili() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_saldi_disponibili))

		' Same construction for tipo_saldi_disponibili.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(saldiDisponibili2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	''' <summary>
	''' Two labels, credit entries first or debit entries first; any other value throws.
	''' </summary>
	Public Shared Function saldiDisponibili2stringa(ByVal tipo_saldi As tipo_saldi_disponibili) As String
		If tipo_saldi = tipo_saldi_disponibili.prima_avere Then
			Return "Disponibilità (prima avere)"
		ElseIf tipo_saldi = tipo_saldi_disponibili.prima_dare Then
			Return "Disponibilità (prima dare)"
		Else
			Throw New NotSupportedException("dati_ricalcolo.saldiDisponibili2stringa(): Unknown saldi_disponibili type.")
		End If
	End Function

	''' <summary>
	''' Load uses it for the line after tipo_rimessa_creditori.
	''' </summary>
	Public Shared Function tipo_saldi_disponibili_TryParse(ByVal instr As String, ByRef descrizione As tipo_saldi_disponibili) As Boolean
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_saldi_disponibili))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(saldiDisponibili2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	'stringa interfaccia periodicità analitica di calcolo
	Public Shared Function elenco_tipo_scansione_competenze() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_scansione_competenze))

		' Same construction for tipo_scansione_competenze.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(scansione_competenze2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	''' <summary>
	''' Two labels, by quarter (horizontal) or by kind (vertical); any other value throws.
	''' </summary>
	Public Shared Function scansione_competenze2stringa(ByVal tipo_scansione As tipo_scansione_competenze) As String
		If tipo_scansione = tipo_scansione_competenze.orizzontale Then
			Return "Per trimestre (orizzontale)"
		ElseIf tipo_scansione = tipo_scansione_competenze.verticale Then
			Return "Per competenza (verticale)"
		Else
			Throw New NotSupportedException("dati_ricalcolo.scansione_competenze2stringa(): Unknown scansione_competenze type.")
		End If
	End Function

	''' <summary>
	''' Read only from files of VERSIONE_2 or later.
	''' </summary>
	Public Shared Function tipo_scansione_competenze_TryParse(ByVal instr As String, ByRef descrizione As tipo_scansione_competenze) As Boolean
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_scansione_competenze))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(scansione_competenze2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function

	'stringa interfaccia posizione della CCI CMS extra fido
	Public Shared Function elenco_tipo_posizione_extra_rettificato() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_posizione_extra_rettificato))

		' Same construction for tipo_posizione_extra_rettificato.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(posizione_extra_rettificato2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	''' <summary>
	''' Four labels for the analysis point: start, before legitimate CMS, before illegitimate CMS,
	''' end; any other value throws.
	''' </summary>
	Public Shared Function posizione_extra_rettificato2stringa(ByVal tipo_posizione As tipo_posizione_extra_rettificato) As String
		If tipo_posizione = tipo_posizione_extra_rettificato.inizio Then
			Return "Inizio"
		ElseIf tipo_posizione = tipo_posizione_extra_rettificato.prima_CMS_legittime Then
			Return "Prima CMS legittime"
		ElseIf tipo_posizione = tipo_posizione_extra_rettificato.prima_CMS_illegittime Then
			Return "Prima CMS illegittime"
		ElseIf tipo_posizione = tipo_posizione_extra_rettificato.fine Then
			Return "Fine (inerte)"
		Else
			Throw New NotSupportedException("dati_ricalcolo.posizione_extra_rettificato2stringa(): Unknown posizione_extra_rettificato type.")
		End If
	End Function

	''' <summary>
	''' Read only from files of VERSIONE_2 or later, as the last setting before the closing tag.
	''' </summary>
	Public Shared Function tipo_posizione_extra_rettificato_TryParse(ByVal instr As String, ByRef descrizione As tipo_posizione_extra_rettificato) As Boolean
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_posizione_extra_rettificato))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(posizione_extra_rettificato2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function


	'stringa interfaccia variazione valuta se utilizzare o meno saldi rettificati (tipo switch)
	Public Shared Function elenco_tipo_utilizza_saldo() As Array
		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_utilizza_saldo))

		' Same construction for tipo_utilizza_saldo.
		Dim nArr As Array = Array.CreateInstance(GetType(String), arr.GetUpperBound(0) + 1)
		Dim ii As Integer

		For ii = arr.GetLowerBound(0) To arr.GetUpperBound(0)
			nArr.SetValue(utilizza_saldo2stringa(arr.GetValue(ii)), ii)
		Next ii

		Return nArr
	End Function

	''' <summary>
	''' Three labels, Rettificato, Banca and Successivo; any other value throws.
	''' </summary>
	Public Shared Function utilizza_saldo2stringa(ByVal tipo_saldo As tipo_utilizza_saldo) As String
		If tipo_saldo = tipo_utilizza_saldo.rettificato Then
			Return "Rettificato"
		ElseIf tipo_saldo = tipo_utilizza_saldo.banca Then
			Return "Banca"
		ElseIf tipo_saldo = tipo_utilizza_saldo.successivo Then
			Return "Successivo"
		Else
			Throw New NotSupportedException("dati_ricalcolo.utilizza_saldo2stringa(): Unknown tipo_utilizza_saldo type.")
		End If
	End Function

	''' <summary>
	''' Load tries this parse first for utilizza_saldo and reads the line as a Boolean only when it
	''' fails.
	''' </summary>
	Public Shared Function tipo_utilizza_saldo_TryParse(ByVal instr As String, ByRef descrizione As tipo_utilizza_saldo) As Boolean
		Dim i As Integer

		' All enumeration members into an array:
		Dim arr As Array = System.Enum.GetValues(GetType(tipo_utilizza_saldo))
		If Integer.TryParse(instr, i) Then
			If i >= arr.GetLowerBound(0) AndAlso i <= arr.GetUpperBound(0) Then
				descrizione = i
				Return True
			Else
				Return False
			End If
		End If
		i = 0
		For Each valore In arr
			If String.Compare(valore.ToString, instr, True) = 0 OrElse _
				String.Compare(utilizza_saldo2stringa(valore), instr, True) = 0 Then
				descrizione = i
				Return True
			End If
			i = i + 1
		Next
		Return False
	End Function


	'carica le impostazioni dal file passato come argomento
	Public Function Load(ByVal FileReader As IO.StreamReader, _
			ByVal versione As TIPO_VERSIONE_FILE, _
			ByVal numeric As Boolean, _
			Optional ByVal logFileWriter As IO.StreamWriter = Nothing, _
			Optional ByRef row_index As Long = 0) As Boolean

		' Reads the parameter block line by line in a fixed order, skipping lines up to
		' INIZIO_PARAMETRI_RICALCOLO, and writes each field straight into its member, so a failure
		' midway leaves earlier fields already replaced. row_index grows by one per line read and
		' appears in log messages. Returns False at the first missing or invalid line, logging it
		' when a writer is given. Rows are appended to the existing lists, which are not cleared
		' first.
		Dim stringa As String
		Dim riga_accettata As Boolean
		Dim msgstring As String

		Try
			'leggi nella sezione informazioni fld
			Do
				stringa = FileReader.ReadLine
				row_index = row_index + 1

				' In VB, comparing a String with = Nothing is also True for an empty string, so a
				' blank line counts as end of input here and in every check below.
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
					End If
					' Reaching the end, or a blank line, before the start tag counts as success:
					' nothing is loaded and the current settings stay.
					Return True
				End If

				' The tag is matched after trimming and ignoring case; any other line before it is
				' skipped.
				If String.Compare(stringa.Trim, "INIZIO_PARAMETRI_RICALCOLO", True) = 0 Then Exit Do
			Loop

			'lettura tipo valuta
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo valuta non trovato")
				End If
				Return False
			End If
			' The currency is read first because every row loader below receives m_tipo_valuta to
			' interpret its amounts.
			If Not Byte.TryParse(stringa, Me.m_tipo_valuta) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo valuta non valido")
				End If
				Return False
			End If

			'lettura tipo ordinamento data
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo ordinamento movimenti non trovato")
				End If
				Return False
			End If
			' Parsed by the shared TryParse, so a number, an enum name or a label is accepted.
			If Not tipo_ordinamento_data_TryParse(stringa, Me.m_ordinamento_data) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo ordinamento movimenti non valido")
				End If
				Return False
			End If

			'lettura tipo calcolo creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo calcolo creditori non trovato")
				End If
				Return False
			End If
			If Not tipo_calcolo_creditori_TryParse(stringa, Me.m_calcolo_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo calcolo creditori non valido")
				End If
				Return False
			End If

			' flag ricalcolo Ex-Sentenza
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag ricalcolo ex sentenza non trovato")
				End If
				Return False
			End If
			' Save writes Booleans as 1/0 when numeric and as True/False otherwise; both forms
			' come here through Boolean_TryParse.
			If Not Boolean_TryParse(stringa, m_ricalcolo_ex_sentenza) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag ricalcolo ex sentenza non valido")
				End If
				Return False
			End If

			' Files of VERSIONE_4 and later have six more lines here, three flags and three
			' reserved lines; Save always writes them, so it produces this layout.
			If versione >= TIPO_VERSIONE_FILE.VERSIONE_4 Then
				' flag aliquota creditori trimestre
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag aliquota creditori trimestre non trovato")
					End If
					Return False
				End If
				If Not Boolean_TryParse(stringa, Me.m_aliquota_creditori_trimestre) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag aliquota creditori trimestre non valido")
					End If
					Return False
				End If

				' flag applica semplice dopo abolizione capitalizzazioni trimestrali
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag applica capit. semplice dopo 2013 non trovato")
					End If
					Return False
				End If
				' 'riservato' is accepted in place of the flag and loads as False.
				If String.Compare(stringa.Trim, "riservato", True) = 0 Then
					Me.m_cap_semplice_2013 = False
				ElseIf Not Boolean_TryParse(stringa, Me.m_cap_semplice_2013) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag applica capit. semplice dopo 2013 non valido")
					End If
					Return False
				End If

				' flag applica capitalizzazione annuale dopo adeguamento TUB 2016
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag applica capit. annuale dopo TUB 2016 non trovato")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "riservato", True) = 0 Then
					Me.m_cap_annuale_TUB = False
				ElseIf Not Boolean_TryParse(stringa, Me.m_cap_annuale_TUB) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag applica capit. annuale dopo TUB 2016 non valido")
					End If
					Return False
				End If

				' lascia libero 3
				For lt2 = 1 To 3
					' The three reserved lines are read and discarded without checks.
					stringa = FileReader.ReadLine
					row_index = row_index + 1
				Next
			Else
				' Older files have no such lines: this flag is reset to False, while
				' cap_semplice_2013 and cap_annuale_TUB keep their previous values.
				Me.m_aliquota_creditori_trimestre = False
			End If

			' legge tipo capitalizzazione ante creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante creditori non trovata")
				End If
				Return False
			End If
			' Credit settings come in the order ante, post, immediate-capitalization flag,
			' threshold. Debit, CMS and expenses repeat that order, with CMS adding its two period
			' lengths after its threshold.
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_ante_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante creditori non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione post creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post creditori non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_post_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post creditori non valida")
				End If
				Return False
			End If

			' legge flag capitalizza subito in presenza di variazioni creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione creditori non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, Me.m_capital_variazione_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione creditori non trovato")
				End If
				Return False
			End If

			' legge soglia capitalizzazione creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione creditori non trovata")
				End If
				Return False
			End If
			' Date.TryParse uses the current culture's formats, while Save writes dates with
			' DTFI.ShortDatePattern.
			If Not [Date].TryParse(stringa, Me.m_soglia_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione creditori non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione ante debitori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante debitori non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_ante_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante debitori non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione post debitori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post debitori non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_post_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post debitori non valida")
				End If
				Return False
			End If

			' legge flag capitalizza subito in presenza di variazioni debitori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione debitori non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, Me.m_capital_variazione_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione debitori non trovato")
				End If
				Return False
			End If

			' legge soglia capitalizzazione debitori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione debitori non trovata")
				End If
				Return False
			End If
			If Not [Date].TryParse(stringa, Me.m_soglia_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione debitori non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione ante CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante CMS non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_ante_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante CMS non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione post CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post CMS non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_post_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post CMS non valida")
				End If
				Return False
			End If

			' legge flag capitalizza subito in presenza di variazioni CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione CMS non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, Me.m_capital_variazione_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione CMS non trovato")
				End If
				Return False
			End If


			' legge soglia capitalizzazione CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione CMS non trovata")
				End If
				Return False
			End If
			If Not [Date].TryParse(stringa, Me.m_soglia_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione CMS non valida")
				End If
				Return False
			End If

			' legge periodicità ante calcolo CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: periodicità ante CMS non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_ante_periodo_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: periodicità ante CMS non valida")
				End If
				Return False
			End If

			' legge periodicità post calcolo CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: periodicità post CMS non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_post_periodo_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: periodicità post CMS non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione ante spese
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante spese non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_ante_spese) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione ante spese non valida")
				End If
				Return False
			End If

			' legge tipo capitalizzazione post spese
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post spese non trovata")
				End If
				Return False
			End If
			If Not tipo_capitalizzazione_TryParse(stringa, Me.m_post_spese) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo capitalizazione post spese non valida")
				End If
				Return False
			End If

			' legge flag capitalizza subito in presenza di variazioni spese
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione spese non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, Me.m_capital_variazione_spese) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag capitalizza subito alla variazione spese non trovato")
				End If
				Return False
			End If

			' legge soglia capitalizzazione spese
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione spese non trovata")
				End If
				Return False
			End If
			If Not [Date].TryParse(stringa, Me.m_soglia_spese) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: soglia capitalizzazione spese non valida")
				End If
				Return False
			End If

			' legge tipo liquidazione antergata creditori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati creditori non trovato")
				End If
				Return False
			End If
			' Each rate block is preceded by its kind's liquidation setting, parsed by
			' dati_trimestre.
			If Not dati_trimestre.tipo_liquidazione_antergata_TryParse(stringa, Me.m_liquidazione_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati creditori non trovato")
				End If
				Return False
			End If

			' legge TAG INIZIO BLOCCO TASSI CREDITO
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			' Block tags must match exactly after trimming, ignoring case; a blank line fails too.
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "INIZIO_INTERESSI_CREDITORI", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'INIZIO_INTERESSI_CREDITORI'")
				End If
				Return False
			End If

			' Reads rate rows until FINE_INTERESSI_CREDITORI. End of input inside the block is an
			' error, while a bad row is only logged and skipped.
			Do
				' legge cosa seguia (FERMI E' TAG FINE_CREDITI)
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_INTERESSI_CREDITORI'")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "FINE_INTERESSI_CREDITORI", True) = 0 Then Exit Do

				' A new row for each line; riga.load receives False as its last argument here,
				' while the fidi block passes True.
				Dim riga As New riga_condizioni_competenza
				msgstring = ""
				' riga.load returns True when the row is to be kept. Its message text goes to
				' the log when the row is skipped.
				riga_accettata = riga.load(stringa, numeric, versione, Me.m_tipo_valuta, msgstring, row_index, False)
				'perforza se nelle variabili globali non c'è esattamente il valore usato
				'allora rimanda il valore definito in variabile globale
				If riga_accettata Then
					'controllo 
					For lt2 = 0 To Me.m_lista_tassi_credito.Count - 1
						' A row whose decorrenza and limite both equal those of a row already in
						' the list is rejected, including rows that were present before Load
						' began; rows with the same decorrenza and different limite are all kept.
						If riga.decorrenza = Me.m_lista_tassi_credito(lt2).decorrenza AndAlso _
								riga.limite = Me.m_lista_tassi_credito(lt2).limite Then
							msgstring = msgstring & "decorrenza e limite già presenti nell'elenco"
							riga_accettata = False
							Exit For
						End If
					Next
				End If
				If Not riga_accettata Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", saltato caricamento di un tasso a credito dei parametri ricalcolo: " & vbCrLf & msgstring)
					End If
					riga = Nothing
				Else
					' Accepted rows are added in file order, without sorting.
					Me.m_lista_tassi_credito.Add(riga)
					riga = Nothing
				End If
			Loop

			' legge tipo liquidazione antergata debitori
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati debitori non trovato")
				End If
				Return False
			End If
			If Not dati_trimestre.tipo_liquidazione_antergata_TryParse(stringa, Me.m_liquidazione_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati debitori non trovato")
				End If
				Return False
			End If

			' legge TAG INIZIO BLOCCO TASSI DEBITO
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "INIZIO_INTERESSI_DEBITORI", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'INIZIO_INTERESSI_DEBITORI'")
				End If
				Return False
			End If

			Do
				' legge cosa seguia (FERMI E' TAG FINE_CREDITI)
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_INTERESSI_DEBITORI'")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "FINE_INTERESSI_DEBITORI", True) = 0 Then Exit Do

				' Debit-rate rows follow the same rules as credit rows: the same loader flag and
				' the same decorrenza-and-limite duplicate test.
				Dim riga As New riga_condizioni_competenza
				msgstring = ""
				riga_accettata = riga.load(stringa, numeric, versione, Me.m_tipo_valuta, msgstring, row_index, False)
				'perforza se nelle variabili globali non c'è esattamente il valore usato
				'allora rimanda il valore definito in variabile globale
				If riga_accettata Then
					'controllo 
					For lt2 = 0 To Me.m_lista_tassi_debito.Count - 1
						If riga.decorrenza = Me.m_lista_tassi_debito(lt2).decorrenza AndAlso _
								riga.limite = Me.m_lista_tassi_debito(lt2).limite Then
							msgstring = msgstring & "decorrenza e limite già presenti nell'elenco"
							riga_accettata = False
							Exit For
						End If
					Next
				End If
				If Not riga_accettata Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", saltato caricamento di un tasso a debito dei parametri ricalcolo: " & vbCrLf & msgstring)
					End If
					riga = Nothing
				Else
					Me.m_lista_tassi_debito.Add(riga)
					riga = Nothing
				End If
			Loop

			' legge tipo liquidazione antergata CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati CMS non trovato")
				End If
				Return False
			End If
			If Not dati_trimestre.tipo_liquidazione_antergata_TryParse(stringa, Me.m_liquidazione_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo liquidazione trimestri antergati CMS non trovato")
				End If
				Return False
			End If

			' legge tipo saldi CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo saldi CMS non trovato")
				End If
				Return False
			End If
			' saldi_CMS is parsed by dati_trimestre.tipo_saldi_CMS_TryParse.
			If Not dati_trimestre.tipo_saldi_CMS_TryParse(stringa, Me.m_saldi_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo saldi CMS non trovato")
				End If
				Return False
			End If

			' legge TAG INIZIO BLOCCO ALIQUOTE CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "INIZIO_CMS", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'INIZIO_CMS'")
				End If
				Return False
			End If

			Do
				' legge cosa seguia (FERMI E' TAG FINE_CMS)
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_CMS'")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "FINE_CMS", True) = 0 Then Exit Do

				Dim riga As New riga_condizioni_competenza
				msgstring = ""
				' CMS rows follow the same rules as the rate blocks.
				riga_accettata = riga.load(stringa, numeric, versione, Me.m_tipo_valuta, msgstring, row_index, False)
				'perforza se nelle variabili globali non c'è esattamente il valore usato
				'allora rimanda il valore definito in variabile globale
				If riga_accettata Then
					'controllo 
					For lt2 = 0 To Me.m_lista_CMS.Count - 1
						If riga.decorrenza = Me.m_lista_CMS(lt2).decorrenza AndAlso _
								riga.limite = Me.m_lista_CMS(lt2).limite Then
							msgstring = msgstring & "decorrenza e limite già presenti nell'elenco"
							riga_accettata = False
							Exit For
						End If
					Next
				End If
				If Not riga_accettata Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", saltato caricamento di un aliquota CMS dei parametri ricalcolo: " & vbCrLf & msgstring)
					End If
					riga = Nothing
				Else
					Me.m_lista_CMS.Add(riga)
					riga = Nothing
				End If
			Loop

			' legge TAG INIZIO BLOCCO FIDI
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "INIZIO_FIDI", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'INIZIO_FIDI'")
				End If
				Return False
			End If

			Do
				' legge cosa seguia (FERMI E' TAG FINE_CREDITI)
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_FIDI'")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "FINE_FIDI", True) = 0 Then Exit Do

				' Fidi rows are loaded with True, and duplicates are judged by decorrenza alone,
				' the same one-row-per-decorrenza rule Importa_fidi_da_conto applies.
				Dim riga As New riga_condizioni_competenza
				msgstring = ""
				riga_accettata = riga.load(stringa, numeric, versione, Me.m_tipo_valuta, msgstring, row_index, True)
				'perforza se nelle variabili globali non c'è esattamente il valore usato
				'allora rimanda il valore definito in variabile globale
				If riga_accettata Then
					'controllo 
					For lt2 = 0 To Me.m_lista_fidi.Count - 1
						If riga.decorrenza = Me.m_lista_fidi(lt2).decorrenza Then
							msgstring = msgstring & "decorrenza già presente nell'elenco"
							riga_accettata = False
							Exit For
						End If
					Next
				End If
				If Not riga_accettata Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", saltato caricamento di un fido dei parametri ricalcolo: " & vbCrLf & msgstring)
					End If
					riga = Nothing
				Else
					Me.m_lista_fidi.Add(riga)
					riga = Nothing
				End If
			Loop

			' legge TAG INIZIO BLOCCO MOVIMENTI
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "INIZIO_MOVIMENTI", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'INIZIO_MOVIMENTI'")
				End If
				Return False
			End If
			Do
				' legge cosa seguia (FERMI E' TAG FINE_MOVIMENTI)
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_MOVIMENTI'")
					End If
					Return False
				End If
				If String.Compare(stringa.Trim, "FINE_MOVIMENTI", True) = 0 Then Exit Do

				' Movement rows have no duplicate check; each accepted row gets its disponibilità
				' date recomputed as in CommittStorniBindingList.
				Dim riga As New riga_movimenti
				msgstring = ""
				riga_accettata = riga.load(stringa, numeric, versione, Me.m_tipo_valuta, msgstring, row_index)
				If Not riga_accettata Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", saltato caricamento di un movimento di storno/correzione dei parametri ricalcolo: " & vbCrLf & msgstring)
					End If
					riga = Nothing
				Else
					riga.SetNonEditableData(riga_movimenti.CalcolaDataDisponibilità(riga.data, riga.valuta, riga.descrizione))
					Me.m_lista_storni.Add(riga)
					riga = Nothing
				End If
			Loop

			' legge inizio ultimo decennio
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: data inizio ultimo decennio non trovata")
				End If
				Return False
			End If
			' The date line must directly follow FINE_MOVIMENTI.
			If Not [Date].TryParse(stringa, m_data_prescrizione) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: data inizio ultimo decennio non valida")
				End If
				Return False
			End If

			' legge rimessa di movimenti
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo rimessa creditori non trovato")
				End If
				Return False
			End If
			' After the date come four settings in order: rimessa creditori, disponibili order,
			' prescribed-period rimessa, last-decade rimessa.
			If Not riga_movimenti.tipo_rimessa_TryParse(stringa, m_tipo_rimessa_creditori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo rimessa creditori non valido")
				End If
				Return False
			End If

			' legge flag avere/dare
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo ordinamento per saldo disponibile non trovato")
				End If
				Return False
			End If
			If Not tipo_saldi_disponibili_TryParse(stringa, m_ordinamento_disponibili) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: tipo ordinamento per saldo disponibile non valido")
				End If
				Return False
			End If

			' legge condizione di rimessa per il periodo prescritto
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: condizione pagamento periodo prescritto non trovata")
				End If
				Return False
			End If
			If Not tipo_rimessa_prescritta_TryParse(stringa, m_rimessa_prescritto) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: condizione pagamento periodo prescritto non valida")
				End If
				Return False
			End If

			' legge condizione di rimessa per l'ultimo decennio
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: condizione pagamento ultimo decennio non trovata")
				End If
				Return False
			End If
			If Not tipo_rimessa_decennio_TryParse(stringa, m_rimessa_decennio) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: condizione pagamento ultimo decennio non valida")
				End If
				Return False
			End If

			' legge flag applica rettifiche
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag applica rettifiche non trovato")
				End If
				Return False
			End If
			' As with the VERSIONE_4 flags, 'riservato' loads as False.
			If String.Compare(stringa.Trim, "riservato", True) = 0 Then
				Me.m_applica_rettifiche = False
			ElseIf Not Boolean_TryParse(stringa, m_applica_rettifiche) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag applica rettifiche non valido")
				End If
				Return False
			End If

			' lascia libero 3
			stringa = FileReader.ReadLine
			' Three reserved lines, skipped without checks; Save writes 'riservato' into each.
			row_index = row_index + 1
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			stringa = FileReader.ReadLine
			row_index = row_index + 1

			' legge flag condizioni pagamento debiti
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento debitori non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, m_paga_debitori) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento debitori non valido")
				End If
				Return False
			End If

			' legge flag condizioni pagamento CMS
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento CMS non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, m_paga_CMS) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento CMS non valido")
				End If
				Return False
			End If

			' legge flag condizioni pagamento spese
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			If stringa = Nothing Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento spese non trovato")
				End If
				Return False
			End If
			If Not Boolean_TryParse(stringa, m_paga_spese) Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: flag pagamento spese non valido")
				End If
				Return False
			End If

			' Files before VERSIONE_2 end the block here, and the five later settings take the
			' same defaults the constructor uses.
			If versione < TIPO_VERSIONE_FILE.VERSIONE_2 Then
				m_utilizza_saldo = tipo_utilizza_saldo.rettificato
				m_ridetermina_fido_inferiore = False
				m_abilita_controllo_rettifiche = True
				m_scansione_competenze = tipo_scansione_competenze.orizzontale
				m_pos_extrafido_rettificato = tipo_posizione_extra_rettificato.prima_CMS_illegittime
			Else
				' legge flag usare saldo banca o rettificato
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag tipo utilizza saldo non trovato")
					End If
					Return False
				End If
				' Besides the enum forms, a Boolean is accepted here: True maps to banca and
				' False to rettificato. riga_accettata is reused only as a scratch Boolean for
				' that parse.
				If Not tipo_utilizza_saldo_TryParse(stringa, m_utilizza_saldo) Then
					If Not Boolean_TryParse(stringa, riga_accettata) Then
						If Not IsNothing(logFileWriter) Then
							logFileWriter.WriteLine("Riga " & row_index.ToString & _
									", errore nel caricamento dei parametri ricalcolo: flag tipo utilizza saldo non valido")
						End If
						Return False
					Else
						If riga_accettata Then
							m_utilizza_saldo = tipo_utilizza_saldo.banca
						Else
							m_utilizza_saldo = tipo_utilizza_saldo.rettificato
						End If
					End If
				End If

				' legge flag ridetermina se fido inferiore
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag ridetermina se fido inferiore non trovato")
					End If
					Return False
				End If
				If Not Boolean_TryParse(stringa, m_ridetermina_fido_inferiore) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag ridetermina se fido inferiore non valido")
					End If
					Return False
				End If

				' legge flag disattiva controllo rettifiche con saldo extra fido
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag abilita controllo rettifiche non trovato")
					End If
					Return False
				End If
				If Not Boolean_TryParse(stringa, m_abilita_controllo_rettifiche) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: flag abilita controllo rettifiche non valido")
					End If
					Return False
				End If

				' legge modo di scansione competenze
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: metodo scansione competenze non trovato")
					End If
					Return False
				End If
				If Not tipo_scansione_competenze_TryParse(stringa, m_scansione_competenze) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: metodo scansione competenze non valido")
					End If
					Return False
				End If

				' legge punto analisi economica capitolo legittimo extrafido
				stringa = FileReader.ReadLine
				row_index = row_index + 1
				If stringa = Nothing Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo: punto analisi capitale legittimo extra non trovato")
					End If
					Return False
				End If
				If Not tipo_posizione_extra_rettificato_TryParse(stringa, m_pos_extrafido_rettificato) Then
					If Not IsNothing(logFileWriter) Then
						logFileWriter.WriteLine("Riga " & row_index.ToString & _
								", errore nel caricamento dei parametri ricalcolo:punto analisi capitale legittimo extra non valido")
					End If
					Return False
				End If
			End If

			' legge TAG FINE PARAMETRI
			stringa = FileReader.ReadLine
			row_index = row_index + 1
			' The closing tag must come next; any extra line before it makes the load fail.
			If stringa = Nothing OrElse String.Compare(stringa.Trim, "FINE_PARAMETRI_RICALCOLO", True) <> 0 Then
				If Not IsNothing(logFileWriter) Then
					logFileWriter.WriteLine("Riga " & row_index.ToString & _
							", errore nel caricamento dei parametri ricalcolo: non trovato TAG 'FINE_PARAMETRI_RICALCOLO'")
				End If
				Return False
			End If
		Catch ex As Exception
			'errore nella lettura/scrittura
			If Not IsNothing(logFileWriter) Then
				' Only the row number is logged, not the exception's message.
				logFileWriter.WriteLine("Riga " & row_index.ToString & _
						", errore di runtime nel caricamento dei parametri ricalcolo")
			End If
			Return False
		End Try

		'tutto bene
		Return True

	End Function

	'salva le impostazioni individuare il file passato come argomento
	Public Function Save(ByVal fileWriter As IO.StreamWriter, _
			ByVal numeric As Boolean) As Boolean

		' Writes the block in the order Load reads it, always in the layout Load expects for
		' VERSIONE_4 and later, with the five trailing settings included. With numeric set, enums
		' are written as integers and Booleans as 1 or 0; otherwise as enum names and True/False.
		' Returns False when a row's own Save fails or an exception occurs, and the block is then
		' left without its closing tag.
		Dim i As Integer
		Dim riga_condizioni As riga_condizioni_competenza
		Dim riga_movimento As riga_movimenti

		'scrivi marcatori e dati iniziali
		Try
			' scrivi tutti gli altri dati
			fileWriter.WriteLine("INIZIO_PARAMETRI_RICALCOLO")

			' scrivi i parametri caricati
			fileWriter.WriteLine(Me.m_tipo_valuta.ToString)
			' ordinamento_data, calcolo_creditori and two flags, matching Load's second through
			' fifth lines.
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ordinamento_data, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_calcolo_creditori, Integer).ToString)
				If Me.m_ricalcolo_ex_sentenza Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				If Me.m_aliquota_creditori_trimestre Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_ordinamento_data.ToString)
				fileWriter.WriteLine(Me.m_calcolo_creditori.ToString)
				fileWriter.WriteLine(Me.m_ricalcolo_ex_sentenza.ToString)
				fileWriter.WriteLine(Me.m_aliquota_creditori_trimestre.ToString)
			End If
			If numeric Then
				If Me.m_cap_semplice_2013 Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				If Me.m_cap_annuale_TUB Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_cap_semplice_2013.ToString)
				fileWriter.WriteLine(Me.m_cap_annuale_TUB.ToString)
			End If
			' Three placeholders matching the reserved lines Load skips.
			For i = 1 To 3
				fileWriter.WriteLine("riservato")
			Next
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ante_creditori, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_post_creditori, Integer).ToString)
				If Me.m_capital_variazione_creditori Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_ante_creditori.ToString)
				fileWriter.WriteLine(Me.m_post_creditori.ToString)
				fileWriter.WriteLine(Me.m_capital_variazione_creditori.ToString)
			End If
			' Dates use DTFI.ShortDatePattern whatever the value of numeric.
			fileWriter.WriteLine(Me.m_soglia_creditori.ToString(DTFI.ShortDatePattern))
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ante_debitori, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_post_debitori, Integer).ToString)
				If Me.m_capital_variazione_debitori Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_ante_debitori.ToString)
				fileWriter.WriteLine(Me.m_post_debitori.ToString)
				fileWriter.WriteLine(Me.m_capital_variazione_debitori.ToString)
			End If
			fileWriter.WriteLine(Me.m_soglia_debitori.ToString(DTFI.ShortDatePattern))
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ante_CMS, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_post_CMS, Integer).ToString)
				If Me.m_capital_variazione_CMS Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_ante_CMS.ToString)
				fileWriter.WriteLine(Me.m_post_CMS.ToString)
				fileWriter.WriteLine(Me.m_capital_variazione_CMS.ToString)
			End If
			fileWriter.WriteLine(Me.m_soglia_CMS.ToString(DTFI.ShortDatePattern))
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ante_periodo_CMS, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_post_periodo_CMS, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_ante_periodo_CMS.ToString)
				fileWriter.WriteLine(Me.m_post_periodo_CMS.ToString)
			End If
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_ante_spese, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_post_spese, Integer).ToString)
				If Me.m_capital_variazione_spese Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_ante_spese.ToString)
				fileWriter.WriteLine(Me.m_post_spese.ToString)
				fileWriter.WriteLine(Me.m_capital_variazione_spese.ToString)
			End If
			fileWriter.WriteLine(Me.m_soglia_spese.ToString(DTFI.ShortDatePattern))
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_liquidazione_creditori, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_liquidazione_creditori.ToString)
			End If
			fileWriter.WriteLine("INIZIO_INTERESSI_CREDITORI")
			For Each riga_condizioni In Me.m_lista_tassi_credito
				' The last argument False matches what Load passes for rate rows; fidi use True
				' below.
				If Not riga_condizioni.Save(fileWriter, numeric, Me.m_tipo_valuta, False) Then
					Return False
				End If
			Next
			fileWriter.WriteLine("FINE_INTERESSI_CREDITORI")
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_liquidazione_debitori, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_liquidazione_debitori.ToString)
			End If
			fileWriter.WriteLine("INIZIO_INTERESSI_DEBITORI")
			For Each riga_condizioni In Me.m_lista_tassi_debito
				If Not riga_condizioni.Save(fileWriter, numeric, Me.m_tipo_valuta, False) Then
					Return False
				End If
			Next
			fileWriter.WriteLine("FINE_INTERESSI_DEBITORI")

			If numeric Then
				fileWriter.WriteLine(CType(Me.m_liquidazione_CMS, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_saldi_CMS, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_liquidazione_CMS.ToString)
				fileWriter.WriteLine(Me.m_saldi_CMS.ToString)
			End If

			fileWriter.WriteLine("INIZIO_CMS")
			For Each riga_condizioni In Me.m_lista_CMS
				If Not riga_condizioni.Save(fileWriter, numeric, Me.m_tipo_valuta, False) Then
					Return False
				End If
			Next
			fileWriter.WriteLine("FINE_CMS")


			fileWriter.WriteLine("INIZIO_FIDI")
			For Each riga_condizioni In Me.m_lista_fidi
				If Not riga_condizioni.Save(fileWriter, numeric, Me.m_tipo_valuta, True) Then
					Return False
				End If
			Next
			fileWriter.WriteLine("FINE_FIDI")


			fileWriter.WriteLine("INIZIO_MOVIMENTI")
			For Each riga_movimento In Me.m_lista_storni
				' Movements are written in their current list order.
				If Not riga_movimento.Save(fileWriter, numeric, Me.m_tipo_valuta) Then
					Return False
				End If
			Next
			fileWriter.WriteLine("FINE_MOVIMENTI")
			fileWriter.WriteLine(Me.m_data_prescrizione.ToString(DTFI.ShortDatePattern))
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_tipo_rimessa_creditori, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_ordinamento_disponibili, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_rimessa_prescritto, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_rimessa_decennio, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_tipo_rimessa_creditori.ToString)
				fileWriter.WriteLine(Me.m_ordinamento_disponibili.ToString)
				fileWriter.WriteLine(Me.m_rimessa_prescritto.ToString)
				fileWriter.WriteLine(Me.m_rimessa_decennio.ToString)
			End If

			If numeric Then
				If Me.m_applica_rettifiche Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_applica_rettifiche.ToString)
			End If
			' Three reserved lines, matched by the three unchecked reads in Load.
			fileWriter.WriteLine("riservato")
			fileWriter.WriteLine("riservato")
			fileWriter.WriteLine("riservato")
			If numeric Then
				If Me.m_paga_debitori Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				If Me.m_paga_CMS Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				If Me.m_paga_spese Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
			Else
				fileWriter.WriteLine(Me.m_paga_debitori.ToString)
				fileWriter.WriteLine(Me.m_paga_CMS.ToString)
				fileWriter.WriteLine(Me.m_paga_spese.ToString)
			End If

			' The five settings Load reads only from files of VERSIONE_2 or later.
			If numeric Then
				fileWriter.WriteLine(CType(Me.m_utilizza_saldo, Integer).ToString)
				If Me.m_ridetermina_fido_inferiore Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				If Me.m_abilita_controllo_rettifiche Then
					fileWriter.WriteLine("1")
				Else
					fileWriter.WriteLine("0")
				End If
				fileWriter.WriteLine(CType(Me.m_scansione_competenze, Integer).ToString)
				fileWriter.WriteLine(CType(Me.m_pos_extrafido_rettificato, Integer).ToString)
			Else
				fileWriter.WriteLine(Me.m_utilizza_saldo.ToString)
				fileWriter.WriteLine(Me.m_ridetermina_fido_inferiore.ToString)
				fileWriter.WriteLine(Me.m_abilita_controllo_rettifiche.ToString)
				fileWriter.WriteLine(Me.m_scansione_competenze.ToString)
				fileWriter.WriteLine(Me.m_pos_extrafido_rettificato.ToString)
			End If

			fileWriter.WriteLine("FINE_PARAMETRI_RICALCOLO")

		Catch ex As Exception
			'errore nella scrittura
			Return False
		End Try

		'tutto bene
		Return True

	End Function

#End Region


	''' <summary>
	''' Builds, for credit interest, debit interest, CMS and expenses, the periods from quarter
	''' index 0 to the capitalization quarter of l_ultima_data_possibile, each a run of quarters
	''' with its capitalization quarter. Quarters are numbered n = (anno - ANNO_OFFSET) * 4 + quarto
	''' - 1, so n \ 4 + ANNO_OFFSET and n Mod 4 + 1 recover them. Each kind's threshold splits ante
	''' from post settings, and the 2013 and TUB flags override credit and debit interest from fixed
	''' quarters on.
	''' </summary>
	Public Shared Sub Definisci_periodi(ByVal l_ultima_data_possibile As Date, _
			ByRef lista_periodi_Creditori As List(Of dati_periodo), ByRef lista_periodi_Debitori As List(Of dati_periodo), _
			ByRef lista_periodi_CMS As List(Of dati_periodo), ByRef lista_periodi_Spese As List(Of dati_periodo), _
			ByVal lsoglia_passaggio_creditori As Date, ByVal lcapital_var_creditori_banca As Boolean, _
			ByVal ante_creditori As tipo_capitalizzazione, ByVal ante_debitori As tipo_capitalizzazione, _
			ByVal ante_CMS As tipo_capitalizzazione, ByVal ante_spese As tipo_capitalizzazione, _
			ByVal soglia_creditori As Date, ByVal soglia_debitori As Date, ByVal soglia_CMS As Date, ByVal soglia_spese As Date, _
			ByVal post_creditori As tipo_capitalizzazione, ByVal post_debitori As tipo_capitalizzazione, _
			ByVal post_CMS As tipo_capitalizzazione, ByVal post_spese As tipo_capitalizzazione, _
			ByVal ante_periodo_CMS As tipo_capitalizzazione, ByVal post_periodo_CMS As tipo_capitalizzazione, _
			ByVal capital_var_creditori As Boolean, ByVal capital_var_debitori As Boolean, _
			ByVal capital_var_CMS As Boolean, ByVal capital_var_spese As Boolean, _
			ByVal cap_semplice_2013 As Boolean, ByVal cap_annuale_TUB As Boolean)

		' I trimestri sono numerati da 0 (1900 Q1): n = (anno - 1900) * 4 + quarto - 1
		Dim l_anno_fine As Integer
		Dim l_quarto_fine As Byte
		Dim l_anno As Integer
		Dim l_quarto As Byte
		' The end uses calcolatore_banca's capitalization quarter, while the thresholds below use
		' dati_trimestre's solar quarter.
		calcolatore_banca.trova_trimestre_capitalizzazione(l_ultima_data_possibile, l_anno_fine, l_quarto_fine)
		' n_fine is capped at 803, the last quarter of year index 200, so the loops stay bounded.
		Dim n_fine As Integer = Math.Min((l_anno_fine - ANNO_OFFSET) * 4 + l_quarto_fine - 1, 200 * 4 + 3)
		dati_trimestre.trova_trimestre_solare(lsoglia_passaggio_creditori, l_anno, l_quarto)
		' n_banca is the quarter index of lsoglia_passaggio_creditori; credit quarters up to it
		' are never quarterly.
		Dim n_banca As Integer = (l_anno - ANNO_OFFSET) * 4 + l_quarto - 1
		' semplice dopo il 31/12/2013, annuale dalla riforma art. 120 TUB (in vigore dal 1/10/2016)
		Dim n_2013 As Integer = (2013 - ANNO_OFFSET) * 4 + 3
		' n_2013 is the fourth quarter of its year (+3) and n_TUB the third (+2); each override
		' starts at the quarter after them.
		Dim n_TUB As Integer = (2016 - ANNO_OFFSET) * 4 + 2

		' The arrays are indexed by kind in the order credit, debit, CMS, expenses, matching
		' liste.
		Dim ante() As tipo_capitalizzazione = {ante_creditori, ante_debitori, ante_CMS, ante_spese}
		Dim post() As tipo_capitalizzazione = {post_creditori, post_debitori, post_CMS, post_spese}
		Dim soglia() As Date = {soglia_creditori, soglia_debitori, soglia_CMS, soglia_spese}
		Dim capital_var() As Boolean = {capital_var_creditori, capital_var_debitori, capital_var_CMS, capital_var_spese}
		Dim liste(3) As List(Of dati_periodo)

		' ordine: creditori, debitori, CMS, spese
		For c As Integer = 0 To 3
			liste(c) = New List(Of dati_periodo)
			dati_trimestre.trova_trimestre_solare(soglia(c), l_anno, l_quarto)
			' The threshold is clipped to n_fine, so when it lies after the end every quarter uses
			' the ante settings.
			Dim n_soglia As Integer = Math.Min((l_anno - ANNO_OFFSET) * 4 + l_quarto - 1, n_fine)
			Dim n As Integer = 0
			' Each pass makes one period from n to n_end and continues at n_end + 1, so periods
			' neither overlap nor leave gaps.
			While n <= n_fine
				' tratto di capitalizzazione omogenea in cui cade il trimestre n: nessun periodo lo scavalca
				Dim tipo As tipo_capitalizzazione
				Dim periodo_CMS As tipo_capitalizzazione
				Dim seg_fine As Integer
				' cv can be replaced for a single credit period below without changing
				' capital_var(c).
				Dim cv As Boolean = capital_var(c)
				Dim TUB As Boolean = False
				' Example: n_soglia = 41 and n = 40 use the ante setting with the segment ending
				' at 41; from n = 42 the post setting runs to n_fine.
				If n <= n_soglia Then
					tipo = ante(c) : periodo_CMS = ante_periodo_CMS : seg_fine = n_soglia
				Else
					tipo = post(c) : periodo_CMS = post_periodo_CMS : seg_fine = n_fine
				End If
				If c <= 1 Then
					' For credit and debit only: after n_TUB, annual to the end, with TUB set.
					' After n_2013, simple, ending at n_TUB when both flags are set. Before
					' n_2013, the segment end is clipped so no period crosses either switch.
					If cap_annuale_TUB AndAlso n > n_TUB Then
						tipo = tipo_capitalizzazione.annuale : seg_fine = n_fine : TUB = True
					ElseIf cap_semplice_2013 AndAlso n > n_2013 Then
						tipo = tipo_capitalizzazione.semplice : seg_fine = n_fine
						If cap_annuale_TUB Then seg_fine = Math.Min(n_TUB, n_fine)
					Else
						If cap_semplice_2013 Then seg_fine = Math.Min(seg_fine, n_2013)
						If cap_annuale_TUB Then seg_fine = Math.Min(seg_fine, n_TUB)
					End If
				End If
				' creditori: mai trimestrale prima della soglia di passaggio della banca
				If c = 0 AndAlso tipo = tipo_capitalizzazione.trimestrale AndAlso n <= n_banca Then
					tipo = tipo_capitalizzazione.annuale
					If n_banca < seg_fine Then seg_fine = n_banca : cv = lcapital_var_creditori_banca
				End If

				' durata del periodo: annuale, o per la CMS quella scelta se non capitalizza trimestralmente
				Dim n_end As Integer = n
				' Annual periods run to the end of n's calendar year or to the segment end,
				' whichever comes first, as do CMS periods with semplice and an annual period
				' length; every other period is the single quarter n.
				If tipo = tipo_capitalizzazione.annuale OrElse _
					(c = 2 AndAlso tipo = tipo_capitalizzazione.semplice AndAlso periodo_CMS = tipo_capitalizzazione.annuale) Then
					n_end = Math.Min((n \ 4) * 4 + 3, seg_fine)
				End If
				' trimestre di capitalizzazione
				Dim n_cap As Integer
				' Quarterly periods capitalize at their own quarter. Annual ones capitalize at the
				' year's last quarter, or at the segment end when that comes first and cv is set,
				' never past n_fine. Simple ones all capitalize at seg_fine: with seg_fine = 41,
				' quarters 0 through 41 each get n_cap = 41.
				If tipo = tipo_capitalizzazione.trimestrale Then
					n_cap = n_end
				ElseIf tipo = tipo_capitalizzazione.annuale Then
					n_cap = (n \ 4) * 4 + 3
					If seg_fine < n_cap AndAlso cv Then n_cap = seg_fine
					If n_cap > n_fine Then n_cap = n_fine
				Else
					n_cap = seg_fine
				End If

				' Example: n = 42 becomes anno ANNO_OFFSET + 10, quarto 3.
				Dim l_periodo As New dati_periodo
				With l_periodo
					.saldo_scalare_finale = 0
					.anno_iniziale = n \ 4 + ANNO_OFFSET
					.quarto_iniziale = CByte(n Mod 4 + 1)
					.anno_finale = n_end \ 4 + ANNO_OFFSET
					.quarto_finale = CByte(n_end Mod 4 + 1)
					.anno_capital = n_cap \ 4 + ANNO_OFFSET
					.quarto_capital = CByte(n_cap Mod 4 + 1)
					' TUB: gli interessi debitori annuali sono addebitati il 1 marzo dell'anno successivo
					If TUB AndAlso c = 1 Then .forced_date = New Date(.anno_capital + 1, 3, 1)
				End With
				liste(c).Add(l_periodo)
				n = n_end + 1
			End While
		Next

		' The ByRef arguments receive the new lists; any lists passed in are left unmodified.
		lista_periodi_Creditori = liste(0)
		lista_periodi_Debitori = liste(1)
		lista_periodi_CMS = liste(2)
		lista_periodi_Spese = liste(3)
	End Sub
End Class
