' Holds the program's fixed values and shared state: file-format strings, rates, tolerances,
' scales, defaults, grid widths, section tags, and module-wide tables and flags that other code
' fills. Const members are compiled into the code that uses them. The other fields get their
' values from the module's initializers, which run in the order written the first time any
' non-Const member is reached. One of those initializers, Imposta_cultura, fixes the Italian
' culture for numbers and dates. It also makes that culture the culture of the thread that
' triggered it and of threads without their own, so the first access decides which thread gets it.
Imports System.Globalization

Module variabili_globali
    Public Const SIAE_TEXT As String = "Reg. SIAE 16/11/2012  n. 008585-D007773"

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until some code allocates it; indexing it before
    ''' that throws NullReferenceException.
    ''' </summary>
    Public PARAMETRI_DATA_DISPONIBILE() As tipo_data_disponibilità

    'righe: anni 1900-2100, colonne: quarti 1-4 (cfr. Inizializza_LUT_ORDINE_CAPITALIZZAZIONI)
    Public FATTORE_ORDINE_FINALE_LUT(200, 3) As Long
    ''' <summary>
    ''' VB bounds are upper indices, so each table has 201 rows (0 to 200) and 4 columns (0 to 3).
    ''' NUMERO_TOTALE_ANNI is 200, one less than the row count.
    ''' </summary>
    Public FATTORE_ORDINE_INIZIALE_LUT(200, 3) As Long
    ''' <summary>
    ''' A single Long, not a table like the two above.
    ''' </summary>
    Public FATTORE_ORDINE_OPERAZIONE_LUT As Long

    'versione (non) DEMO--------------------------------------------------
    Public ABILITA_OPZIONI_AVANZATE As Boolean
    ''' <summary>
    ''' These flags start False until assigned, so every option they gate is off until code turns it
    ''' on.
    ''' </summary>
    Public ABILITA_NOTIFICHE_INSERIMENTO As Boolean
    Public ABILITA_TOOLTIP_INSERIMENTO As Boolean
    Public ABILITA_NOTIFICHE_SECONDARIE As Boolean

    'Stringa per versioni da parte di terzi
    Public Const CUSTOM_VERSION_TEXT As String = ""
    'Variabile stato edit--------------------------------------------------
    Public EDITING_DESCRIZIONE_TEXT As Boolean

    '---------------------VARIABILI DI PROGETTO-----------------------
    'valori di versione dei file--------------------------------------------------
    Public Const STRINGA_VERSIONE_FILE_1 As String = "VERSIONE 1.0"
    Public Const STRINGA_VERSIONE_FILE_2 As String = "VERSIONE 2.0"
    Public Const STRINGA_VERSIONE_FILE_3 As String = "VERSIONE 3.0"
    Public Const STRINGA_VERSIONE_FILE_4 As String = "VERSIONE 4.0"
    Public Const STRINGA_VERSIONE_FILE_5 As String = "VERSIONE 5.0"
    Public Const STRINGA_VERSIONE_FILE_6 As String = "VERSIONE 6.0"
    ''' <summary>
    ''' Same text as STRINGA_VERSIONE_FILE_6, which makes the sixth format the current one.
    ''' </summary>
    Public Const STRINGA_VERSIONE_FILE_CORRENTE As String = "VERSIONE 6.0"

    'Variabili separatori screttore------------------------------------
    'cultura fissa del programma (numeri con la virgola decimale, date giorno/mese/anno),
    'indipendente dalle impostazioni della macchina
    Private Const NOME_CULTURA As String = "it-IT"
    ''' <summary>
    ''' Holds the character code of the decimal separator's first character, not the character
    ''' itself: 44 for the comma of it-IT. It reads the culture directly, so it does not depend on
    ''' Imposta_cultura having run before it.
    ''' </summary>
    Public DECIMAL_SEPARATOR As Integer = AscW(CultureInfo.GetCultureInfo(NOME_CULTURA).NumberFormat.NumberDecimalSeparator)

    'variabili di progetto TASTIERINI--------------------------------------------------
    Public Const TASTIERINO_VIRGOLA_LIRE As Boolean = True
    'variabili di progetto--------------------------------------------------
    Public Const MAX_DIFFERENZA_GIORNI = "30"

    ''' <summary>
    ''' The fiscal rate defaults below are fractions, while this limit is in percent. Multiplying
    ''' 0.26 by FATTORE_ALIQUOTA gives 26, on the scale of this limit.
    ''' </summary>
    Public Const MAX_ALIQUOTA_PERCENTUALE As Double = 100
    Public Const DEFAULT_ALIQUOTA_FISCALE_ANTE_GIUGNO_1996 As Double = 0.3
    Public Const DEFAULT_ALIQUOTA_FISCALE_ANTE_2012 As Double = 0.27
    Public Const DEFAULT_ALIQUOTA_FISCALE_DAL_2012 As Double = 0.2
    Public Const DEFAULT_ALIQUOTA_FISCALE_DAL_2014 As Double = 0.26

    ''' <summary>
    ''' Day-count bases: 365 for ordinary years and 366 for leap years.
    ''' </summary>
    Public Const BASE_CALCOLO_INTERESSI As Integer = 365
    Public Const BASE_CALCOLO_INTERESSI_BISESTILE As Integer = 366
    Public Const FATTORE_ALIQUOTA As Double = 100

    '-----------CONVERSIONE-----------------------------
    Public Const TASSO_CONVERSIONE As Double = 1936.27
    Public Const MOLTIPLICATORE_EURO As Double = 1000000
    Public Const MOLTIPLICATORE_EURO_DIV100 As Double = 10000 'moltiplicatore euro /100
    '-----------TOLLERANZE------------------------------
    Public Const TOLLERANZA_LIRE As Long = 100
    ''' <summary>
    ''' TOLLERANZA_EURO is 1000 times TOLLERANZA_LIRE, and TOLLERANZA_EURO_RETTIFICA is 10 times
    ''' TOLLERANZA_EURO.
    ''' </summary>
    Public Const TOLLERANZA_EURO As Long = 100000
    Public Const TOLLERANZA_EURO_RETTIFICA As Long = 1000000
    Public Const TOLLERANZA_RIPARTIZIONE As Double = 0.1
    ''' <summary>
    ''' Two different thresholds: 1e-12 next to division and 1e-6 next to tolerance of zero, six
    ''' orders of magnitude apart.
    ''' </summary>
    Public Const EPSILON_DIVISION_ZERO As Double = 0.000000000001
    Public Const EPSILON_TOLERANCE_ZERO As Double = 0.000001

    Public Const SCALA_NUMERI_LIRE As Double = 1000
    Public Const SCALA_NUMERI_EURO As Double = 1

    Public Const DEFAULT_DESCRIZIONE_MOVIMENTI As tipo_operazione = tipo_operazione.generica_data_valuta
    ''' <summary>
    ''' Not Const, so until assigned it holds the enum's zero value, tipo_rimessa.saldo_neg_extra.
    ''' That is the same value as DEFAULT_RIMESSA_CRED_AVERE_BANCA.
    ''' </summary>
    Public DEFAULT_RIMESSA_MOVIMENTI As tipo_rimessa
    Public Const DEFAULT_RIMESSA_CRED_AVERE_BANCA As tipo_rimessa = tipo_rimessa.saldo_neg_extra
    ''' <summary>
    ''' This and every default below it are tipo_rimessa.mai; only the creditor default above
    ''' differs.
    ''' </summary>
    Public Const DEFAULT_RIMESSA_DEB_AVERE_BANCA As tipo_rimessa = tipo_rimessa.mai
    Public Const DEFAULT_RIMESSA_CMS_AVERE_BANCA As tipo_rimessa = tipo_rimessa.mai
    Public Const DEFAULT_RIMESSA_SPESE_AVERE_BANCA As tipo_rimessa = tipo_rimessa.mai

    Public Const DEFAULT_RIMESSA_DEB_AVERE_RICALC As tipo_rimessa = tipo_rimessa.mai
    Public Const DEFAULT_RIMESSA_CMS_AVERE_RICALC As tipo_rimessa = tipo_rimessa.mai
    Public Const DEFAULT_RIMESSA_SPESE_AVERE_RICALC As tipo_rimessa = tipo_rimessa.mai

    '-----------DIMENSIONE ARRAY di default-------------------
    Public Const DEFAULT_LUNGHEZZA_SCALARE As Integer = 90
    Public Const DEFAULT_LUNGHEZZA_MOVIMENTI As Integer = 200
    Public Const DEFAULT_LUNGHEZZA_COSTI As Integer = 3

    'VALORI DEFAULT OPERAZIONI -----------------------------------------------------------
    Public Const DEFAULT_TRIMESTRI_ANTERGATI As Integer = 3
    Public Const DEFAULT_ANNI_DURATA_CONTO As Integer = 10
    'variabili di progetto-------------------

    'inserisci le variabili di progetto da definire-------------
    Public Const ANNO_OFFSET As Integer = 1900
    Public Const NUMERO_TOTALE_ANNI As Integer = 200

    'codice variabili di default apertura maschere---------------
    Public Const DEFAULT_ANNO_INIZIALE As Integer = 2000
    Public Const DEFAULT_QUARTO_INIZIALE As Integer = 1
    Public Const DEFAULT_START_USURA_ANNO As Integer = 1997
    Public Const DEFAULT_START_USURA_QUARTO As Integer = 2
    Public Const DEFAULT_PRIMO_ANNO_EURO As Integer = 2002

    '----------------------------------------------------------------------------------------
    'variabili di progetto storniate spese antergate:-----
    'sono i giorni di antergazione, -1 scalare inizio quarto
    'cos=0 scalare fine quarto
    'patrimoniale : trimestri da prosciugare
    Public Const NUMERO_GIORNI_A_CHIUSURA_SCALARE As Integer = 0

    'variabili di progetto-----------------
    Public Const STRINGA_CHIUSURA_CONTO As String = "Saldo finale a chiusura conto"
    'variabili di progetto-----------------

    Public Const DEFAULT_NOME_CONTO As String = "<non assegnato>"
    Public Const TAG_NESSUN_LIMITE As String = "nessun_limite"
    'stile numerico--------------------------------------------------
    Public Const STILE_VALUTA_ALIQUOTA As NumberStyles = NumberStyles.AllowDecimalPoint Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowLeadingSign
    Public Const STILE_VALUTA_EURO As NumberStyles = NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign
    Public Const STILE_VALUTA_LIRE As NumberStyles = NumberStyles.AllowThousands Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign

    ''' <summary>
    ''' The separators the number styles above accept come from the culture set here.
    ''' </summary>
    Public STILE_CULTURA As System.Globalization.CultureInfo = Imposta_cultura(NOME_CULTURA)
    ''' <summary>
    ''' Must stay below STILE_CULTURA, because initializers run top to bottom. Placed above it,
    ''' STILE_CULTURA would still be Nothing and this access would throw.
    ''' </summary>
    Public DTFI As System.Globalization.DateTimeFormatInfo = STILE_CULTURA.DateTimeFormat

    Public Const VALUTA_LIRE As Byte = 0
    Public Const VALUTA_EURO As Byte = 1
    '-------------VARIABILI GESTIONE PASSAGGI-----------------
    Public Const INS_MOVIMENTI As Byte = 0
    Public Const INS_SCALARE As Byte = 1

    '-------------VARIABILI CREAZIONE GRIGLIE----------------

    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_POSIZIONE As Integer = 30
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_DATA As Integer = 80
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_VALUTA As Integer = 80
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_DESCRIZIONE As Integer = 170
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_RIMESSA As Integer = 120
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_GIORNI As Integer = 45
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_PARAMETRO As Integer = 60
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_NOTA As Integer = 180
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_CHECK As Integer = 40
    Public Const GRIGLIA_LARGHEZZA_MINIMA_COLONNE_MESSAGGIO As Integer = 20


    'date capitalizzazione------------------
    'fine trimestre 30/06/2000: dal 1/07/2000 la capitalizzazione segue la delibera CICR del 9/02/2000
    Public DEFAULT_SOGLIA_CAPITALIZZAZIONE_DEBITORI As Date = New Date(2000, 6, 30)
    ''' <summary>
    ''' Not Const: Date values are set at start.
    ''' </summary>
    Public DEFAULT_SOGLIA_CAPITALIZZAZIONE_CREDITORI As Date = New Date(2000, 6, 30)
    ''' <summary>
    ''' Each threshold is a field of its own with the same starting value, so reassigning one leaves
    ''' the others unchanged.
    ''' </summary>
    Public DEFAULT_SOGLIA_CAPITALIZZAZIONE_CMS As Date = New Date(2000, 6, 30)
    Public DEFAULT_SOGLIA_CAPITALIZZAZIONE_SPESE As Date = New Date(2000, 6, 30)
    Public DEFAULT_SOGLIA_PERIODO_CREDITORI As Date = New Date(2000, 6, 30)

    'variabile estensione competenze-------------------------------
    Public Const INTERESSI_CREDITORI_STRINGA As String = "Interessi creditori"
    Public Const INTERESSI_CREDITORI_NETTI_STRINGA As String = "Interessi creditori (netti)"
    Public Const INTERESSI_DEBITORI_STRINGA As String = "Interessi debitori"
    Public Const CMS_STRINGA As String = "Commissione massimo scoperto"
    Public Const SPESE_STRINGA As String = "Altre spese/storni banca"
    Public Const SPESE_RETTIFICHE_STRINGA As String = "Spese/storni/rettif. banca"
    Public Const RETTIFICA_BANCA_STRINGA As String = "Rettifica competenze banca"

    ''' <summary>
    ''' False until assigned.
    ''' </summary>
    Public TASSI_BOT_LEGALI_ABILITATI As Boolean
    ''' <summary>
    ''' These tables stay Nothing until some code assigns them; a lookup before that fails on
    ''' Nothing.
    ''' </summary>
    Public TABELLA_SOGLIE_ANTICIPI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_SOGLIE_ORDINARI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_SOGLIE_ORD_NON_AFFIDATI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TEGM_ANTICIPI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TEGM_ORDINARI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TEGM_ORD_NON_AFFIDATI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_SOGLIE_CMS As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TASSI_LEGALI As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TASSI_BOT_DEBITO As List(Of funzioni_tabelle.riga_aliquota)
    Public TABELLA_TASSI_BOT_CREDITO As List(Of funzioni_tabelle.riga_aliquota)

    'parametri connessioni con le finestre----------------
    'variabili di dichiarazione filename e directory---------
    Public NOME_DIRECTORY_CORRENTE As String
    ''' <summary>
    ''' Both Nothing until assigned.
    ''' </summary>
    Public NOME_FILE_CORRENTE As String

    'VARIABILI PER IL SALVATAGGIO E IL CARICAMENTO DELLE MASCHERE
    Public Const TAG_CONTO_START As String = "INIZIO_CONTO"
    Public Const TAG_CONTO_STOP As String = "FINE_CONTO"
    Public Const TAG_CONTO_NOTA_START As String = "INIZIO_NOTA_CONTO"
    Public Const TAG_CONTO_NOTA_STOP As String = "FINE_NOTA_CONTO"
    Public Const TAG_PARAMETRI_BANCA_START As String = "INIZIO_PARAMETRI_BANCA"
    Public Const TAG_PARAMETRI_BANCA_STOP As String = "FINE_PARAMETRI_BANCA"
    Public Const TAG_PARAMETRI_RICALCOLO_START As String = "INIZIO_PARAMETRI_RICALCOLO"
    Public Const TAG_PARAMETRI_RICALCOLO_STOP As String = "FINE_PARAMETRI_RICALCOLO"
    Public Const TAG_PARAMETRI_DISPONIBILE_START As String = "INIZIO_PARAMETRI_DISPONIBILE"
    Public Const TAG_PARAMETRI_DISPONIBILE_STOP As String = "FINE_PARAMETRI_DISPONIBILE"
    Public Const TAG_TRIMESTRE_START As String = "INIZIO_TRIMESTRE"
    Public Const TAG_TRIMESTRE_STOP As String = "FINE_TRIMESTRE"
    Public Const TAG_MOVIMENTI_START As String = "INIZIO_MOVIMENTI"
    Public Const TAG_MOVIMENTI_STOP As String = "FINE_MOVIMENTI"
    Public Const TAG_SCALARE_START As String = "INIZIO_SCALARE"
    Public Const TAG_SCALARE_STOP As String = "FINE_SCALARE"
    Public Const TAG_TASSI_DEBITO_START As String = "INIZIO_INTERESSI_DEBITORI"
    Public Const TAG_TASSI_DEBITO_STOP As String = "FINE_INTERESSI_DEBITORI"
    Public Const TAG_TASSI_CREDITO_START As String = "INIZIO_INTERESSI_CREDITORI"
    Public Const TAG_TASSI_CREDITO_STOP As String = "FINE_INTERESSI_CREDITORI"
    Public Const TAG_CMS_START As String = "INIZIO_CMS"
    Public Const TAG_CMS_STOP As String = "FINE_CMS"
    Public Const TAG_FIDI_START As String = "INIZIO_FIDI"
    Public Const TAG_FIDI_STOP As String = "FINE_FIDI"
    Public Const TAG_CARTACEE_START As String = "INIZIO_COMPETENZE_CARTACEE"
    Public Const TAG_CARTACEE_STOP As String = "FINE_COMPETENZE_CARTACEE"
    Public Const TAG_TRIMESTRE_REV_A_START As String = "INIZIO_DATI_TRIMESTRE_REV_A"
    Public Const TAG_TRIMESTRE_REV_A_STOP As String = "FINE_DATI_TRIMESTRE_REV_A"
    Public Const TAG_TRIMESTRE_REV_B_START As String = "INIZIO_DATI_TRIMESTRE_REV_B"
    Public Const TAG_TRIMESTRE_REV_B_STOP As String = "FINE_DATI_TRIMESTRE_REV_B"
    ''' <summary>
    ''' A separator with a space on each side, not a START/STOP pair like the tags above.
    ''' </summary>
    Public Const TAG_NOTA_ADDED As String = " - "

    ''' <summary>
    ''' Culture used to read and write numbers and dates; it also becomes the culture of the
    ''' program's threads, since FormatNumber and Date.TryParse use the current culture.
    ''' </summary>
    Private Function Imposta_cultura(ByVal l_nome As String) As CultureInfo
        ' GetCultureInfo returns a cached read-only instance, so STILE_CULTURA and DTFI cannot be
        ' modified. Setting one of their properties throws InvalidOperationException.
        Dim l_cultura As CultureInfo = CultureInfo.GetCultureInfo(l_nome)
        ' Reaches threads that have not set their own culture, including ones started later.
        CultureInfo.DefaultThreadCurrentCulture = l_cultura
        ' Sets the culture of the thread running the module's initializers, which is the thread
        ' that first reached a non-Const member.
        Threading.Thread.CurrentThread.CurrentCulture = l_cultura
        Return l_cultura
    End Function

End Module
