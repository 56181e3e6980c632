''' <summary>
''' Declares the option sets, codes and records that the calculations pass around: enumerations
''' whose members take 0, 1, 2 and so on in the order written, except tipo_operazione and
''' tipo_valuta, which fix some values, plus three structures and one class. Reordering or inserting
''' a member changes the number behind every later one, so any stored number would then read as a
''' different member. TIPO_VERSIONE_FILE runs from DEVELOPMENT at 0, and each VERSIONE_n has the
''' value n, up to VERSIONE_6 at 6.
''' </summary>
Public Enum TIPO_VERSIONE_FILE
    DEVELOPMENT
    VERSIONE_1
    VERSIONE_2
    VERSIONE_3
    VERSIONE_4
    VERSIONE_5
    VERSIONE_6
End Enum

Public Enum tipo_calcolo_creditori
    ricalcolati
    banca_ricapitalizzati
    banca_mantenuti
End Enum

Public Enum tipo_calcolo_usura
    BdI_2002_oneri
    BdI_2002_interessi
    Circ_2005
    BdI_2009
    TAEG
    BdI_2016
    BdI_vigente
    BdI_vig_cass_18
End Enum

Public Enum indice_competenza
    debitori
    CMS
    spese
End Enum

Public Enum tipo_rimessa
    saldo_neg_extra
    saldo_neg_intra_extra
    mai
    sempre
    saldo_pos_saldo_neg_extra
End Enum

Public Enum tipo_posizione_extra_rettificato
    inizio
    prima_CMS_legittime
    prima_CMS_illegittime
    fine
End Enum

Public Enum tipo_competenza
    tasso_credito
    tasso_debito
    CMS
End Enum

Public Enum tipo_scansione_competenze
    orizzontale
    verticale
End Enum

Public Enum tipo_liquidazione_antergata
    saldo_precedenti
    non_liquidare
    solo_guadagno_banca
    solo_guadagno_cliente
    aggiungi_sempre
End Enum
''' <summary>
''' Values come in three explicit blocks, so declaration order is not numeric order.
''' generica_data_valuta to giroconto_avere are 0 to 19, addebito to altre_spese are 20 to 40, and
''' saldo_iniziale_attivo to rettifica_CMS_banca are 41 to 43. A member added at the end of the
''' first block would take 20, the same value as addebito. One added after altre_spese would take
''' 41, alongside saldo_iniziale_attivo.
''' </summary>
Public Enum tipo_operazione
    generica_data_valuta = 0
    generica_data_operazione
    generica_da_scalare
    accredito_competenze
    versamento_assegni
    versamento_assegni_stessa_banca
    versamento_assegno_circolari
    versamento_contanti
    storno_avere
    versamento_assegni_valori_terzi
    disponibilità_presentazione_effetti
    presentazione_effetti
    bonifico_entrata
    effetti_maturati
    assegno_pagato
    estinzione_anticipo
    valori_diversi
    passaggio_sofferenza
    sconto_avere
    giroconto_avere
    saldo_iniziale_attivo = 41
    rettifica_interessi_banca
    rettifica_CMS_banca
    addebito = 20
    bonifico_uscita
    addebito_competenze
    prelevamento_sportello
    saldo_iniziale
    giroconto_dare
    imposta_bollo
    canone_internet_banking
    emissione_assegno
    disposizione_favore_terzi
    commissioni
    spese_trimestrali
    effetti_insoluti
    assegno_impagato
    prelievo_assegno_interno
    effetti_ritirati
    carta_credito
    storno_dare
    CMS
    competenze_conto_accessorio
    altre_spese
End Enum
Public Enum tipo_utilizza_saldo
    rettificato
    banca
    successivo
End Enum
Public Enum tipo_rimessa_pagata_decennio
    niente
    ricalcolo_extra
    ricalcolo_tutto
End Enum
''' <summary>
''' ricalcolo_extra and ricalcolo_tutto are 2 and 3 here but 1 and 2 in
''' tipo_rimessa_pagata_decennio, so the two types do not convert into each other by number.
''' </summary>
Public Enum tipo_rimessa_pagata_prescritto
    banca_extra
    banca_tutto
    ricalcolo_extra
    ricalcolo_tutto
End Enum

Public Enum tipo_ordinamento_data
    data_valuta
    data_disponibilità
    data_operazione
End Enum
Public Enum tipo_data_scalare
    inizio_trimestre
    centro_trimestre
    data_specifica
    data_valuta
End Enum

''' <summary>
''' Each data_operazione_N has the value N, from data_operazione at 0 to data_operazione_7 at 7, and
''' data_valuta follows at 8. The same name data_valuta is 0 in tipo_ordinamento_data and 3 in
''' tipo_data_scalare.
''' </summary>
Public Enum tipo_data_disponibilità
    data_operazione
    data_operazione_1
    data_operazione_2
    data_operazione_3
    data_operazione_4
    data_operazione_5
    data_operazione_6
    data_operazione_7
    data_valuta
End Enum

Public Enum tipo_capitalizzazione
    semplice
    trimestrale
    annuale
End Enum
Public Enum tipo_saldi_disponibili
    prima_avere
    prima_dare
End Enum

Public Enum tipo_saldi_CMS
    valuta_scalare
    prima_avere
    prima_dare
End Enum

Public Enum tipo_gestione_licenza
    generazione
    aggiornamento
    rimozione
End Enum

Public Enum tipo_origine_banca_numeri_competenze
    entrambi_uguali
    numeri_banca_competenze_enucleato
    numeri_enucleato_competenze_banca
    solo_numeri
    solo_competenze
    nessuno
End Enum
Public Structure dati_creditori
    Dim interessi_lordi As Long
    Dim ritenuta_fiscale As Long
    Dim aliquota_fiscale As Double
    Dim data_aliquota As Date
    Dim anno_iniziale As Integer
    Dim anno_finale As Integer
    Dim quarto_iniziale As Byte
    Dim quarto_finale As Byte
    Dim data_capital As Date
End Structure
''' <summary>
''' A class, unlike the structures around it. Assigning a dati_periodo shares one object, so a
''' change made through one variable is seen through every other. Assigning a dati_creditori or
''' dati_usura copies its fields.
''' </summary>
Public Class dati_periodo
    Public anno_iniziale As Integer
    Public anno_finale As Integer
    Public anno_capital As Integer
    Public quarto_iniziale As Byte
    Public quarto_finale As Byte
    Public quarto_capital As Byte
    Public saldo_scalare_finale As Long
    Public forced_date As Date
End Class
Public Structure dati_usura
    Dim numeri_debitori As Long
    Dim interessi_debitori As Double
    Dim CMS As Double
    Dim salto_CMS_annuale As Boolean
    Dim massimo_scoperto As Long
    Dim spese As Long
    Dim altre_spese As Long
    Dim rettifica_banca_interessi As Long
    Dim rettifica_banca_CMS As Long
    Dim rettifica_usura_interessi As Long
    Dim rettifica_usura_CMS As Long
    Dim rettifica_usura_spese As Long
    ''' <summary>
    ''' A Byte rather than the tipo_valuta enum; the enum is Byte-based too, with lira 0 and euro 1,
    ''' so a cast between them keeps the code.
    ''' </summary>
    Dim tipo_valuta As Byte
End Structure
Public Enum tipo_conto_usura
    ordinario
    ord_non_affidato
    anticipi
    manuale
End Enum
Public Enum tipo_caricamento_numeri_usura
    banca
    banca_enucleato
    ricalcolo
    banca_modificato
    banca_enucleato_modificato
    ricalcolo_modificato
End Enum
''' <summary>
''' Same members in the same order as tipo_caricamento_numeri_usura, so equal names carry equal
''' values in both.
''' </summary>
Public Enum tipo_caricamento_competenze_usura
    banca
    banca_enucleato
    ricalcolo
    banca_modificato
    banca_enucleato_modificato
    ricalcolo_modificato
End Enum
''' <summary>
''' Numbered one above tipo_calcolo_usura because nessuna takes 0. Circ_2005, BdI_2009, TAEG and
''' BdI_2016 are 2, 3, 4 and 5 there but 3, 4, 5 and 6 here.
''' </summary>
Public Enum tipo_formula_rettifiche_usura
    nessuna
    BdI_2002_CMS_Int
    BdI_2002_CMS_One
    Circ_2005
    BdI_2009
    TAEG
    BdI_2016
    Tempo_vigente
    Tempo_vigente_Cass_18
End Enum
Public Enum tipo_rettifica_competenze_usura
    annulla_competenze
    riconduci_soglia
    manuale
End Enum
Public Structure stato_usura
    Dim conto_usura As tipo_conto_usura
    Dim caricamento_numeri As tipo_caricamento_numeri_usura
    Dim caricamento_competenze As tipo_caricamento_competenze_usura
    Dim formula_rettifiche As tipo_formula_rettifiche_usura
    Dim rettifica_competenze As tipo_rettifica_competenze_usura
End Structure
''' <summary>
''' Currency of a quarter or of an output: the same values as VALUTA_LIRE (0) and VALUTA_EURO (1).
''' </summary>
Public Enum tipo_valuta As Byte
    lira = 0
    euro = 1
End Enum
