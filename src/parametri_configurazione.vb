Module parametri_configurazione
    Public Const LICENZA_TRAINING As Boolean = False
    Public Const LICENZA_TRAINING_TEXT As String = "(LICENZA TRAINING)"
    Public Const SINGOLA_ISTANZA_ESECUZIONE As Boolean = True
    Public Const AGGIORNA_DATA_IN_ESECUZIONE As Boolean = True
    Public Const NOTIFICA_DESCRIZIONE_GENERICA As Boolean = False
    Public Const PROPAGA_TASSI_BOT_LEGALI_INTRA_EXTRA As Boolean = False

    ' nel caso di modifica di una tabella delle soglie usura da parte delll'utente
    ' determina se le tabelle usura collegate devono essere aggiornate o meno
    Public Const AGGIORNA_VALORI_IN_TABELLE_USURA_COLLEGATE As Boolean = True

    ' in generale le codice della Banca Centrale fa in modo che i tassi variabili non siano
    ' soggetti a capitalizzazione. Questo valore boolean permette di capitalizzare. (La funzione
    ' è comunque disponibile per il codice dell'applicazione)
    Public Const CALCOLO_BANCA_CAPITALIZZA_MOVIMENTI_ENUCLEATI As Boolean = False

    Public Const SPLASHSCREEN_DISPLAY_TIME As Integer = 4000
    Public Const GUIDA_GENERALE_FILE As String = "Help\AlvaVik_Guida.pdf"

    ' il report di stampa in modalita' landscape dovrebbe disabilitata,
    ' ci hanno ripensato i margini asimmetici nel formato landscape, se il report delle rimesse della perizia
    ' ormai in grandfima contiene meno di 12 colonne, è meglio mantenere le pagine nel classico orientamento portrait
    Public Const ABILITA_RICHIESTA_STAMPA_LANDSCAPE As Boolean = True
    ''' <summary>
    ''' Reports with fewer columns than this stay in portrait orientation even when landscape
    ''' printing is enabled.
    ''' </summary>
    Public Const MINIMO_COLONNE_LANDSCAPE As Integer = 12

    ''' <summary>
    ''' Unlike the constants above, this is a field, because a Color value cannot be declared Const,
    ''' so other code can reassign it while the program runs.
    ''' </summary>
    Public COLORE_WARNING_RIGHE As System.Drawing.Color = System.Drawing.Color.Yellow
End Module
