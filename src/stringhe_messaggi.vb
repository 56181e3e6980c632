''' <summary>
''' Collects the program's Italian user-facing texts as public string constants, so any code can
''' show a notice, warning, confirmation question or error by naming a member instead of repeating
''' the literal. Members are grouped by the code after MSG0x, and each group covers one area: row
''' checks during data entry, hidden fields, loading and saving, conversions, the bank calculation,
''' the recalculation and usury analysis. Some texts are complete, while others are fragments to be
''' joined at run time with a value or with a second member, such as the a/b pairs and texts ending
''' in a space. Texts built with vbCrLf stay constant expressions because only constants are
''' concatenated, and, as with any .NET constant, their values are copied into the referencing code
''' at compile time. Only the last member is a field, filled from the application title at run time.
''' </summary>
Module stringhe_messaggi

    ''' <summary>
    ''' Asks whether to turn notification messages off during data entry, and says that anomalies
    ''' will then appear only as rows highlighted in yellow. MSG0x0011 asks the same question from
    ''' the opposite state, saying anomalies will come as confirmation requests.
    ''' </summary>
    Public Const MSG0x0010 As String = "Vuoi disabilitare i messaggi di notifica durante l'inserimento dei dati (eventuali anomalie appariranno automaticamente nelle righe evidenziate in giallo)"
    Public Const MSG0x0011 As String = "Vuoi abilitare i messaggi di notifica durante l'inserimento dei dati (eventuali anomalie saranno comunicate mediante richieste di conferma)"
    ''' <summary>
    ''' States a precondition rather than asking anything: an account must be loaded or created
    ''' before its text note can be edited.
    ''' </summary>
    Public Const MSG0x0012 As String = "E' necessario caricare o creare un nuovo conto prima di modificarne la nota testuale"

    ''' <summary>
    ''' Asks whether the same message should keep appearing for later cases. MSG0x0F_ADD and
    ''' MSG0x0E_ADD hold identical text as separate constants, so changing the wording of one does
    ''' not change the others.
    ''' </summary>
    Public Const MSG0x0B_ADD As String = "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?"
    ''' <summary>
    ''' MSG0x0B01 to MSG0x0B03 split the zero-value check on the last inserted row into three cases:
    ''' both limit and rate zero, only the rate zero, and only the limit zero. For example, a row
    ''' with limit 0 and rate 0 fits the first text and not the other two.
    ''' </summary>
    Public Const MSG0x0B01 As String = "I valori del limite e del tasso/aliquota dell'ultima riga inserita sono nulli. Verificare con attenzione."
    Public Const MSG0x0B02 As String = "Il valore del tasso/aliquota dell'ultima riga inserita è nullo. Verificare con attenzione."
    Public Const MSG0x0B03 As String = "Il valore del limite dell'ultima riga inserita è nullo. Verificare con attenzione."
    ''' <summary>
    ''' Reports that rows without an effective date (decorrenza) were deleted. The wording covers
    ''' one or more rows, so it fits any positive count without giving the number.
    ''' </summary>
    Public Const MSG0x0B05 As String = "Uno o più righe non avevano data decorrenza e quindi sono state eliminate."

    ''' <summary>
    ''' Warns that an inserted effective date is out of order with its neighbours, either before the
    ''' previous row or after the next one. The text itself says the table is sorted by effective
    ''' date and limit anyway, so it asks only for a check.
    ''' </summary>
    Public Const MSG0x2B01 As String = "La data decorrenza inserita è antecedente a quella della riga precedente ovvero  successiva a quella delle riga seguente. I dati di questo prospetto saranno comunque sottoposti a ordinamento per data decorrenza e limite ma è opportuno verificare con attenzione."
    ''' <summary>
    ''' Follows the MSG0x2B01 pattern for the limit among rows with the same effective date. For
    ''' example, two rows on the same date with limits 1000 and then 500 fall in this case, because
    ''' 500 is below 1000.
    ''' </summary>
    Public Const MSG0x2B02 As String = "Il limite inserito è inferiore a quello della riga precedente o della riga seguente avente medesima decorrenza. I dati di questo prospetto saranno comunque sottoposti a ordinamento per data decorrenza e limite ma è opportuno verificare con attenzione."
    ''' <summary>
    ''' Asks for confirmation before sorting the competence table by a chosen column, and warns that
    ''' the data are sorted again by effective date and limit afterwards, so a column order chosen
    ''' by the user does not last.
    ''' </summary>
    Public Const MSG0x2B03 As String = "E' stato richiesto un ordinamento del prospetto competenze secondo una specifica colonna. I dati saranno successivamente sottoposti a ordinamento per data decorrenza e limite, vuoi comunque procedere?"

    ''' <summary>
    ''' MSG0x0201 to MSG0x0208 explain why the fields of a quarter are hidden: data not entered
    ''' despite capitalizations, the quarter left out of the bank calculation or the recalculation,
    ''' the calculation not yet run, or the quarter or account not yet updated. The bank calculation
    ''' and the recalculation have matching pairs: 0x0202/0x0203 and 0x0204/0x0205.
    ''' </summary>
    Public Const MSG0x0201 As String = "I dati di questo trimestre non sono stati inseriti sebbene abbia capitalizzazioni nel periodo."
    Public Const MSG0x0202 As String = "I dati di competenza di questo trimestre non sono visibili perché non è stato considerato nel calcolo bancario."
    Public Const MSG0x0203 As String = "I campi non sono visibili perché non è stato ancora effettuato il calcolo bancario."
    Public Const MSG0x0204 As String = "I dati di competenza di questo trimestre non sono visibili perché non è stato considerato nel ricalcolo."
    Public Const MSG0x0205 As String = "I campi non sono visibili perché non è stato ancora effettuato il ricalcolo."
    Public Const MSG0x0207 As String = "Alcuni campi non sono visibili poiché il trimestre corrente non è stato ancora aggiornato."
    Public Const MSG0x0208 As String = "Alcuni campi non sono visibili poiché il conto non è stato aggiornato con i dati dei trimestri inseriti."
    ''' <summary>
    ''' Covers a recalculation run with credit interest kept as in the bank account. The table then
    ''' shows credit interest taken from the paper statement, while the recalculation computes no
    ''' credit-interest competences or capitalizations.
    ''' </summary>
    Public Const MSG0x0210 As String = "ATTENZIONE: poiché il ricalcolo è stato effettuato utilizzando l'opzione degli interessi creditori mantenuti nel conto banca, i dettagli visualizzati in questa tabella sono relativi agli interessi creditori rilevati dall'estratto conto cartaceo nonostante nel ricalcolo NON sono determinate competenze e capitalizzazioni relative agli interessi creditori."

    ''' <summary>
    ''' MSG0x0401 to MSG0x0403 give the same reminder after Dare/Avere (debit/credit) changed,
    ''' naming the bank adjustment, the recalculation adjustment, or both. The third text is simply
    ''' the other two combined.
    ''' </summary>
    Public Const MSG0x0401 As String = "I valori Dare/Avere sono cambiati, verificare il valore di Rettifica Banca."
    Public Const MSG0x0402 As String = "I valori Dare/Avere sono cambiati, verificare il valore di Rettifica Ricalcolo."
    Public Const MSG0x0403 As String = "I valori Dare/Avere sono cambiati, verificare i valori di Rettifica Banca e Rettifica Ricalcolo."
    ''' <summary>
    ''' Prefix ending with an opening quote, so the new operation description is appended and a
    ''' closing quote completes the sentence. For example, MSG0x0404 &amp; "X" &amp; "'" reads
    ''' ...modificata in 'X'. MSG0x0405 has the same shape for the Avere side.
    ''' </summary>
    Public Const MSG0x0404 As String = "Non risultando una voce in Dare, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '"
    Public Const MSG0x0405 As String = "Non risultando una voce in Avere, per i valori attuali di Dare/Avere, la descrizione operazione è stata modificata in '"
    ''' <summary>
    ''' Warns when an adjustment's absolute value exceeds the absolute difference between Dare and
    ''' Avere. For example, Dare 100 and Avere 40 give a difference of 60, so a bank adjustment of
    ''' -75 matches because 75 &gt; 60. MSG0x0407 states the same bound for the recalculation
    ''' adjustment.
    ''' </summary>
    Public Const MSG0x0406 As String = "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto della differenza tra Dare e Avere. Verificare con attenzione."
    Public Const MSG0x0407 As String = "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto della differenza tra Dare e Avere. Verificare con attenzione."
    ''' <summary>
    ''' Warns of an operation date that falls strictly before the previous row or after the next one
    ''' in the movements list. The text says sorting is by operation date and then value date.
    ''' </summary>
    Public Const MSG0x0408 As String = "La data operazione inserita è antecedente a quella della riga precedente ovvero successiva a quella della riga seguente. I dati di questo conto movimenti saranno comunque sottoposti a ordinamento per data operazione e valuta, ma è opportuno verificare con attenzione."
    ''' <summary>
    ''' MSG0x0409 and MSG0x040A allow one quarter of slack on each side: a value date before the
    ''' start of the previous quarter, or after the end of the following quarter. For example, for a
    ''' second-quarter row, a fourth-quarter value date lies after the end of the third quarter and
    ''' matches MSG0x040A.
    ''' </summary>
    Public Const MSG0x0409 As String = "La data valuta inserita è antecedente all'inizio del trimestre precedente. Verificare con attenzione."
    Public Const MSG0x040A As String = "La data valuta inserita è successiva alla fine del trimestre seguente. Verificare con attenzione."
    ''' <summary>
    ''' Same confirmation pattern as MSG0x2B03, applied to the movements list, whose final sort is
    ''' by operation date and value date.
    ''' </summary>
    Public Const MSG0x040B As String = "E' stato richiesto un ordinamento del conto movimenti secondo una specifica colonna. I dati saranno successivamente sottoposti a ordinamento per data operazione e valuta, vuoi comunque procedere?"
    ''' <summary>
    ''' MSG0x040C and MSG0x040D flag a competence whose side disagrees with the current amounts: a
    ''' Dare item where Avere exceeds Dare, or the reverse.
    ''' </summary>
    Public Const MSG0x040C As String = "La competenza è una voce in Dare ma il valore attuale di Avere è maggiore di Dare, verificare con attenzione."
    Public Const MSG0x040D As String = "La competenza è una voce in Avere ma il valore attuale di Dare è maggiore di Avere, verificare con attenzione."
    ''' <summary>
    ''' MSG0x040E reports that the remittance description was automatically changed to a generic
    ''' item because no Avere entry remains. MSG0x040F only warns of the mismatch and reports no
    ''' change.
    ''' </summary>
    Public Const MSG0x040E As String = "La descrizione rimessa è stata modificata in una voce generica in quanto, per i valori attuali di Dare/Avere, non risultava una voce in Avere."
    Public Const MSG0x040F As String = "La descrizione rimessa si riferisce a una voce in Avere in disaccordo con gli attuali valori di Dare/Avere, verificare con attenzione."

    ''' <summary>
    ''' MSG0x0FB1 to MSG0x0FB3 check signs by competence type: credit interest expects Avere at
    ''' least as large as Dare, while debit interest and the maximum overdraft fee expect the
    ''' opposite. For example, debit interest with Dare 10 and Avere 12 matches MSG0x0FB2.
    ''' </summary>
    Public Const MSG0x0FB1 As String = "La competenza è un interesse creditori ma il valore in Dare è maggiore di quello in Avere. Verificare con attenzione."
    Public Const MSG0x0FB2 As String = "La competenza è un interesse debitori ma il valore in Avere è maggiore di quello in Dare. Verificare con attenzione."
    Public Const MSG0x0FB3 As String = "La competenza è una commissione massimo scoperto ma il valore in Avere è maggiore di quello in Dare. Verificare con attenzione."
    ''' <summary>
    ''' The limit in the text is more than 30 days between the quarter end and the value date of the
    ''' last edited competence, and the text calls this allowed. MSG0x0F04 uses the same 30-day
    ''' figure between operation date and value date.
    ''' </summary>
    Public Const MSG0x0FB4 As String = "I giorni di differenza tra fine trimestre e data_valuta dell'ultima competenza editata sono più di 30. Ciò è consentito ma è preferibile verificare con attenzione."
    ''' <summary>
    ''' MSG0x0FB5 and MSG0x0FB6 state that summary competence rows can be neither edited, in
    ''' description or note, nor deleted.
    ''' </summary>
    Public Const MSG0x0FB5 As String = "I dati riassuntivi delle competenze non sono editabili né nella descrizione dell'operazione né nella nota."
    Public Const MSG0x0FB6 As String = "I dati riassuntivi delle competenze non sono eliminabili."

    ''' <summary>
    ''' MSG0x0D01 to MSG0x0D03 repeat MSG0x0401 to MSG0x0403 for the scalar account, where the
    ''' trigger is a change of balance rather than of Dare/Avere.
    ''' </summary>
    Public Const MSG0x0D01 As String = "Il valore del saldo è cambiato, verificare il valore di Rettifica Banca."
    Public Const MSG0x0D02 As String = "Il valore del saldo è cambiato, verificare il valore di Rettifica Ricalcolo."
    Public Const MSG0x0D03 As String = "Il valore del saldo è cambiato, verificare i valori di Rettifica Banca e Rettifica Ricalcolo."
    ''' <summary>
    ''' MSG0x0D04 to MSG0x0D07 give each adjustment two separate bounds: the absolute change from
    ''' the previous balance and the absolute current balance. For example, previous 500 and current
    ''' 800 give a change of 300, so a bank adjustment of 400 exceeds 300 (MSG0x0D04) but not 800,
    ''' and MSG0x0D05 does not apply.
    ''' </summary>
    Public Const MSG0x0D04 As String = "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto della differenza tra il saldo attuale e il precedente. Verificare con attenzione."
    Public Const MSG0x0D05 As String = "Il valore assoluto di Rettifica Banca è maggiore del valore assoluto del saldo attuale. Verificare con attenzione."
    Public Const MSG0x0D06 As String = "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto della differenza tra il saldo attuale e il precedente. Verificare con attenzione."
    Public Const MSG0x0D07 As String = "Il valore assoluto di Rettifica Ricalcolo è maggiore del valore assoluto del saldo attuale. Verificare con attenzione."
    ''' <summary>
    ''' Stricter than MSG0x0408 because an equal value date also counts: equal to or before the
    ''' previous row, or equal to or after the next one. Sorting here is by value date alone.
    ''' </summary>
    Public Const MSG0x0D08 As String = "La data valuta inserita è uguale o antecedente a quella della riga precedente ovvero uguale o successiva a quella delle riga seguente. I dati di questo conto scalare saranno comunque sottoposti a ordinamento per data valuta ma è opportuno verificare con attenzione."
    ''' <summary>
    ''' Same text as MSG0x0409, held as a separate constant, so editing one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Const MSG0x0D09 As String = "La data valuta inserita è antecedente all'inizio del trimestre precedente. Verificare con attenzione."
    Public Const MSG0x0D0A As String = "E' stato richiesto un ordinamento del conto scalare secondo una specifica colonna. I dati saranno successivamente sottoposti a ordinamento per data valuta, vuoi comunque procedere?"

    Public Const MSG0x0F_ADD As String = "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?"
    ''' <summary>
    ''' MSG0x0F01 to MSG0x0F04 warn about the last inserted movement: zero in both Dare and Avere, a
    ''' generic description on neither side, or more than 30 days between operation date and value
    ''' date. MSG0x0F05 reports rows deleted for lacking an operation date, a value date, or both.
    ''' </summary>
    Public Const MSG0x0F01 As String = "L'ultimo movimento inserito presenta valori nulli sia in Dare sia in Avere. Verificare con attenzione."
    Public Const MSG0x0F02 As String = "La descrizione operazione dell'ultimo movimento inserito è una voce di tipo generico né in Dare né in Avere. Verificare con attenzione."
    Public Const MSG0x0F04 As String = "I giorni di differenza tra data operazione e data valuta dell'ultimo movimento inserito sono più di 30. Ciò è consentito ma è preferibile verificare con attenzione."
    Public Const MSG0x0F05 As String = "Uno o più righe non avevano data operazione e/o data valuta e quindi sono state eliminate."

    Public Const MSG0x0E_ADD As String = "Vuoi continuare a ricevere questo messaggio anche per gli eventuali casi successivi?"
    ''' <summary>
    ''' The 0x0E texts cover the scalar account: a zero balance on the last row, and rows deleted
    ''' for lacking a value date.
    ''' </summary>
    Public Const MSG0x0E01 As String = "L'ultimo movimento inserito presenta un valore nullo del saldo. Verificare con attenzione."
    Public Const MSG0x0E02 As String = "Uno o più righe non avevano data valuta e quindi sono state eliminate."

    ''' <summary>
    ''' MSG0x0601 to MSG0x06B2 cover lost changes, confirmations before clearing a quarter, and
    ''' loading or saving failures. The confirmation texts 0x0602, 0x0604, 0x0607, 0x0609 and 0x06A6
    ''' each warn that unsaved data will be lost if the user continues.
    ''' </summary>
    Public Const MSG0x0601 As String = "Le ultime modifche inserite sono andate perse."
    Public Const MSG0x0602 As String = "Continuando tutte le modifiche inserite saranno perse. Vuoi procedere?"
    Public Const MSG0x0603 As String = "L'aggiornamento dei dati inseriti non è andato a buon fine."
    Public Const MSG0x0604 As String = "Continuando verranno eliminati tutti i dati del trimestre e persi quelli non salvati, vuoi veramente procedere?"
    Public Const MSG0x0605 As String = "Il salvataggio dei dati del conto scalare non è andato a buon fine."
    Public Const MSG0x0606 As String = "Il caricamento dei dati del conto scalare non è andato a buon fine."
    Public Const MSG0x0607 As String = "Continuando verranno eliminati tutti i dati del conto scalare del trimestre e persi quelli non salvati, vuoi veramente procedere?"
    Public Const MSG0x0608 As String = "Il caricamento dei dati del conto movimenti non è andato a buon fine."
    Public Const MSG0x0609 As String = "Continuando verranno eliminati tutti i dati del conto movimenti del trimestre e persi quelli non salvati, vuoi veramente procedere?"
    Public Const MSG0x060A As String = "Il salvataggio dei dati del conto movimenti non è andato a buon fine."
    ''' <summary>
    ''' From here on, each save-failure text names one data set: credit interest, debit interest,
    ''' maximum overdraft fees, competence summary, capitalization list, competence details, or
    ''' remittances.
    ''' </summary>
    Public Const MSG0x060B As String = "Il salvataggio dei dati degli interessi creditori non è andato a buon fine."
    Public Const MSG0x060C As String = "Il salvataggio dei dati degli interessi debitori non è andato a buon fine."
    Public Const MSG0x060D As String = "Il salvataggio dei dati delle commissioni massimo scoperto non è andato a buon fine."
    Public Const MSG0x060E As String = "Il salvataggio dei dati del riassunto competenze non è andato a buon fine."
    Public Const MSG0x060F As String = "Il salvataggio dei dati della lista capitalizzazioni non è andato a buon fine."
    Public Const MSG0x0610 As String = "Il salvataggio dei dati dei dettagli/residui competenze non è andato a buon fine"
    Public Const MSG0x0611 As String = "Il salvataggio dei dati dei dettagli competenze non è andato a buon fine."
    Public Const MSG0x0612 As String = "Il salvataggio dei dati delle rimesse solutorie non è andato a buon fine."
    ''' <summary>
    ''' MSG0x06A1 to MSG0x06A4 cover a quarterly capitalization for ante or post credit interest,
    ''' which the texts call impossible. A1 and A2 report that it was detected and changed to
    ''' annual; A3 and A4 report that the user's choice was left unchanged.
    ''' </summary>
    Public Const MSG0x06A1 As String = "E' stata rilevata una capitalizzazione ante creditori trimestrale ma questo non è possibile, quindi è stata cambiata in capitalizzazione annuale."
    ''' <summary>
    ''' Ends with 'dopo il ' and a trailing space, so a date is appended to finish the advice about
    ''' moving the capitalization threshold. MSG0x06A4 ends the same way.
    ''' </summary>
    Public Const MSG0x06A2 As String = "E' stata rilevata una capitalizzazione post creditori trimestrale ma questo non è possibile, quindi è stata cambiata in capitalizzazione annuale. Spostare eventualmente la soglia di capitalizzazione dopo il "
    Public Const MSG0x06A3 As String = "E' stata scelta una capitalizzazione ante creditori trimestrale ma questo non è possibile, quindi non è stata modificata."
    Public Const MSG0x06A4 As String = "E' stata scelta una capitalizzazione post creditori trimestrale ma questo non è possibile, quindi non è stata modificata. Spostare eventualmente la soglia di capitalizzazione dopo il "
    Public Const MSG0x06A5 As String = "Il salvataggio dei dati delle competenze non è andato a buon fine."
    Public Const MSG0x06A6 As String = "Continuando verranno eliminati tutti i dati delle competenze del trimestre e persi quelli non salvati, vuoi veramente procedere?"
    Public Const MSG0x06A7 As String = "Il caricamento dei dati delle competenze non è andato a buon fine."
    Public Const MSG0x06B0 As String = "Il salvataggio dei dati dei dettagli rimesse solutorie non è andato a buon fine."
    Public Const MSG0x06B1 As String = "Il salvataggio dei dati dei saldi disponibili non è andato a buon fine."
    Public Const MSG0x06B2 As String = "Il salvataggio dei dati del confronto interessi creditori non è andato a buon fine."
    ''' <summary>
    ''' MSG0x06C0a and MSG0x06C1a are identical openings, each completed by its own b part. The C0
    ''' pair adds that the data concern the current quarter, while the C1 pair closes the first
    ''' sentence with a bare full stop. Any text joined between a and b follows 'in questa scheda'.
    ''' </summary>
    Public Const MSG0x06C0a As String = "ATTENZIONE: con questa operazione vengono salvati su file separato unicamente i dati visualizzati in questa scheda"
    ''' <summary>
    ''' A doubled vbCrLf before 'Vuoi proseguire?' leaves a blank line before the question. The
    ''' apostrophe in all’intero is a typographic character, not the straight one used elsewhere,
    ''' which matters when texts are searched or compared.
    ''' </summary>
    Public Const MSG0x06C0b As String = " relativi al trimestre corrente." & vbCrLf & "Per il salvataggio di tutti i dati di progetto, relativi all’intero periodo caricato, è necessario cliccare su OK (per tornare alla schermata principale) e quindi su SALVA PROGETTO." & vbCrLf & vbCrLf & "Vuoi proseguire?"
    Public Const MSG0x06C1a As String = "ATTENZIONE: con questa operazione vengono salvati su file separato unicamente i dati visualizzati in questa scheda"
    Public Const MSG0x06C1b As String = "." & vbCrLf & "Per il salvataggio di tutti i dati di progetto, relativi all’intero periodo caricato, è necessario cliccare su OK (per tornare alla schermata principale) e quindi su SALVA PROGETTO." & vbCrLf & vbCrLf & "Vuoi proseguire?"

    ''' <summary>
    ''' MSG0xEA01 warns that updating the table may take many minutes. MSG0xEA02 asks to run the
    ''' bank calculation now, because the text makes the credit-interest comparison depend on it.
    ''' </summary>
    Public Const MSG0xEA01 As String = "L'aggiornamento della tabella potrebbe richiedere molti minuti. Vuoi proseguire?"
    Public Const MSG0xEA02 As String = "Per effettuare il confronto degli interessi creditori è necessario effettuare ora il calcolo bancario. Vuoi proseguire?"
    ''' <summary>
    ''' MSG0xC401 and MSG0xC402 describe two steps in order: first update the historical account,
    ''' then confirm replacing the present competence data with the imported data.
    ''' </summary>
    Public Const MSG0xC401 As String = "Prima di eliminare i dati di competenza presenti e importare quelli del conto storico è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?"
    Public Const MSG0xC402 As String = "Vuoi eliminare i dati di competenza presenti e importare quelli del conto storico (aggiornato)?"

    ''' <summary>
    ''' MSG0x0301 to MSG0x0306 cover conversion between scalar account and movements account through
    ''' the overall historical account. Each direction has three texts: a question asking to update
    ''' first, a failure of the preliminary update, and a failure of the target update. 0x0301 to
    ''' 0x0303 go from scalar to movements, and 0x0304 to 0x0306 the reverse.
    ''' </summary>
    Public Const MSG0x0301 As String = "E' stata richiesta una conversione da conto scalare a conto movimenti utilizzando le informazioni contenute nel conto storico complessivo. E' necessario prima procedere con l'aggiornamento di quest'ultimo, vuoi continuare?"
    Public Const MSG0x0302 As String = "L'aggiornamento preventivo dei dati modificati nel presente conto scalare non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0303 As String = "L'aggiornamento dei dati in conto movimenti non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0304 As String = "E' stata richiesta una conversione da conto movimenti a conto scalare utilizzando le informazioni contenute nel conto storico complessivo. E' necessario prima procedere con l'aggiornamento di quest'ultimo, vuoi continuare?"
    Public Const MSG0x0305 As String = "L'aggiornamento preventivo dei dati modificati nel presente conto movimenti non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0306 As String = "L'aggiornamento dei dati in conto scalare non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    ''' <summary>
    ''' Covers filling each quarter's starting balance from the historical account, and warns that
    ''' manually entered values are overwritten. Its failure texts MSG0x0308 and MSG0x0309 are
    ''' repeated word for word by MSG0x1092 and MSG0x1093.
    ''' </summary>
    Public Const MSG0x0307 As String = "E' stato richiesto l'aggiornamento automatico del saldo iniziale di ciascun trimestre utilizzando le informazioni contenute nel conto storico complessivo." & vbCrLf & vbCrLf & "I valori inseriti manualmente nelle caselle di controllo di ciascun trimestre saranno sovrscritti e potrebbe essere necessario procedere prima con l'aggiornamento del conto storico complessivo." & vbCrLf & vbCrLf & "Vuoi continuare?"
    Public Const MSG0x0308 As String = "L'aggiornamento preventivo del conto storico complessivo non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0309 As String = "L'aggiornamento automatico dei saldi iniziali non è andato a buon fine. Alcuni dati potrebbero essere andati persi."

    ''' <summary>
    ''' MSG0x0501 to MSG0x0503 cover conversion from Euro to Lire: the question, the
    ''' preliminary-update failure and the conversion failure. MSG0x0504 and MSG0x0505 cover the
    ''' reverse direction.
    ''' </summary>
    Public Const MSG0x0501 As String = "E' stata richiesta una conversione di valuta da Euro a Lire, vuoi procedere?"
    Public Const MSG0x0502 As String = "L'aggiornamento preventivo dei dati modificati nel presente conto non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0503 As String = "L'aggiornamento della valuta in Lire non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x0504 As String = "E' stata richiesta una conversione di valuta da Lire a Euro, vuoi procedere?"
    Public Const MSG0x0505 As String = "L'aggiornamento della valuta in Euro non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    ''' <summary>
    ''' MSG0x0506 and MSG0x0507 ask whether to extend a new setting to quarters already edited. Both
    ''' add that quarters entered later must be checked separately.
    ''' </summary>
    Public Const MSG0x0506 As String = "Vuoi estendere questa nuova impostazione a tutti i trimestri già editati?" & vbCrLf & vbCrLf & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti."
    Public Const MSG0x0507 As String = "Vuoi utilizzare questa impostazione come default ed estenderla ai movimenti di tutti i trimestri già editati?" & vbCrLf & vbCrLf & "Attenzione, tale impostazione va verificata per i trimestri che saranno successivamente inseriti."
    ''' <summary>
    ''' MSG0x0508 and MSG0x0509 are opposite operations on the expenses to reverse in the
    ''' recalculation. The first sets them to the sum of expenses and reversals in the list,
    ''' cancelling their effect; for example, 20 and 5 give 25. The second sets them to 0, restoring
    ''' their effect.
    ''' </summary>
    Public Const MSG0x0508 As String = "Con questa operazione, negli elementi delle competenze di ciascun trimestre, le spese da stornare in ricalcolo saranno impostate al valore della somma di spese e storni riportati nel relativo elenco, in modo tale da annullare il loro effetto nel ricalcolo. Vuoi procedere?"
    Public Const MSG0x0509 As String = "Con questa operazione, negli elementi delle competenze di ciascun trimestre, le spese da stornare in ricalcolo saranno impostate a 0, in modo tale da ripristinare il loro effetto nel ricalcolo. Vuoi procedere?"

    ''' <summary>
    ''' MSG0x0A01 to MSG0x0A04 start in lower case with 'sono stati', so they are sentence endings
    ''' and need a subject naming the affected movements in front of them. MSG0x0A02 and MSG0x0A03
    ''' add advice for a following quarter that is also a scalar account.
    ''' </summary>
    Public Const MSG0x0A01 As String = "sono stati considerati con valuta fittizia al primo giorno del trimestre successivo."
    Public Const MSG0x0A02 As String = "sono stati ripresi con competenza nel trimestre successivo, sempre inserito come conto scalare. E' consigliabile verificare la consistenza di tali dati, qualora il conto scalare di un trimestre non riprenda necessariamente tutte le valute postergate del trimestre precedente."
    Public Const MSG0x0A03 As String = "sono stati considerati con valuta fittizia al primo giorno del trimestre successivo. E' consigliabile verificare la consistenza di tali dati, in quanto il trimestre successivo, sempre inserito come conto scalare, non riprende necessariamente tutte le valute postergate del trimestre precedente."
    Public Const MSG0x0A04 As String = "sono stati depurati da valute ulteriormente successive inserite nei precedenti trimestri."
    ''' <summary>
    ''' MSG0x0A05 to MSG0x0A08 name the stage at which the historical account update failed: scalar
    ''' account finalization, a runtime error, the update of data inside quarters, or building the
    ''' scalar account from movements.
    ''' </summary>
    Public Const MSG0x0A05 As String = "Errore nella finalizzazione del conto scalare: la procedura di aggiornamento del conto storico non è andata a buon fine."
    Public Const MSG0x0A06 As String = "Errore di runtime: la procedura di aggiornamento del conto storico non è andata a buon fine."
    Public Const MSG0x0A07 As String = "Errore nell'aggiornamento dei dati interni ai trimestri: la procedura di aggiornamento del conto storico non è andata a buon fine."
    Public Const MSG0x0A08 As String = "Errore nella determinazione del conto scalare dai movimenti: la procedura di aggiornamento del conto storico non è andata a buon fine."
    Public Const MSG0x0A09 As String = "Non ci sono trimestri validi su cui aggiornare il conto."
    ''' <summary>
    ''' Its own lines state the outcome of each answer: yes limits the competences to the last value
    ''' date entered, and no continues to the end of the quarter.
    ''' </summary>
    Public Const MSG0x0A0A As String = "Il conto è stato chiuso / girato a sofferenza nell’ultimo trimestre caricato?" & vbCrLf & "Se sì, il software calcolerà le competenze solo fino all’ultima data valuta inserita." & vbCrLf & "Se no, il calcolo delle competenze proseguirà fino alla fine del trimestre."
    ''' <summary>
    ''' Ends with 'pari a ' and a trailing space, so a number of days is appended. The constant has
    ''' no closing question mark, so one must come from the appended text.
    ''' </summary>
    Public Const MSG0x0A0B As String = "L'ultima valuta del conto scalare compelssivo potrebbe essere interpretata come a chiusura conto ma esistono degli ulteriori movimenti postergati. Vuoi effettivamente impostare il numero di giorni dell'ultima valuta pari a "
    ''' <summary>
    ''' Ends with 'Codice errore: ', so an error code follows it. MSG0x3A21 and MSG0x9F08 have the
    ''' same shape for the bank calculation and the recalculation.
    ''' </summary>
    Public Const MSG0x0A0C As String = "Non è possibile eseguire l'aggiornamento del conto storico." & vbCrLf & vbCrLf & "Codice errore: "
    ''' <summary>
    ''' Covers quarters with neither movements nor balances entered. The text states that both
    ''' calculations carry forward the last computed balance, and suggests fictitious entries, for
    ''' example to force the end-of-quarter balance to zero.
    ''' </summary>
    Public Const MSG0x0A0D As String = "Nel periodo da esaminare sono presenti dei trimestri in cui NON è stato effettuato alcun inserimento né di movimenti né di saldi da conto scalare. Il calcolo bancario e il ricalcolo sono impostati per considerare in tali trimestri la presenza dell'ultimo saldo utile precedentemente calcolato. " & vbCrLf & vbCrLf & "Qualora si volesse adottare una diversa soluzione, è consigliabile effettuare l'inserimento di opportuni movimenti o saldi fittizi all'interno di tali trimestri (per esempio per forzare a zero il saldo alla fine di ciascun trimestre)." & vbCrLf & vbCrLf & "Vuoi continuare?"

    ''' <summary>
    ''' MSG0x00E1 to MSG0x00E4 concern linking paper competences to account movements. MSG0x00E2 and
    ''' MSG0x00E3 end with 'il file ', so a file name is appended, and a question mark is still
    ''' needed to close the question.
    ''' </summary>
    Public Const MSG0x00E1 As String = "Errore di runtime durante l'associazione delle competenze cartacee ai movimenti del conto."
    Public Const MSG0x00E2 As String = "L'associazione delle competenze cartacee ai movimenti del conto non è andata a buon fine." & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x00E3 As String = "L'associazione delle competenze cartacee ai movimenti del conto è terminata con alcune eccezioni." & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x00E4 As String = "E' necessario operare sul conto per eliminare eventuali associazioni delle competenze cartacee effettuate in precedenza."

    ''' <summary>
    ''' MSG0x0C01 and MSG0x0C02 report inconsistencies in postponed value dates between the scalar
    ''' account and the movements of the updated quarter.
    ''' </summary>
    Public Const MSG0x0C01 As String = "E' stata riscontrata una discrepanza tra la valuta postergata del conto scalare e quella dei movimenti del trimestre aggiornato."
    Public Const MSG0x0C02 As String = "Alcuni movimenti postergati del trimestre aggiornato presentavano delle rettifiche alle operazioni che non sono più riportate nel conto scalare."
    ''' <summary>
    ''' From here on, each view or calculation has three texts: update the historical account first;
    ''' update it because new quarters were not yet counted; or simply confirm. For the bank
    ''' calculation, viewing uses 0x1005/0x1006/0x1007 and running uses 0x1008/0x1009/0x100A.
    ''' MSG0x1015 to MSG0x101A repeat the set for the recalculation.
    ''' </summary>
    Public Const MSG0x1001 As String = "Prima di visualizzare il conto storico complessivo è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?"
    Public Const MSG0x1002 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo per tenere conto di questi trimestri?"
    Public Const MSG0x1003 As String = "Vuoi procedere all'aggiornamento del conto storico complessivo?"
    Public Const MSG0x1005 As String = "Prima di visualizzare le competenze da calcolo bancario è necessario procedere all'aggiornamento del conto storico complessivo e poi al calcolo bancario, vuoi continuare?"
    Public Const MSG0x1006 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il calcolo bancario e vederne le competenze?"
    Public Const MSG0x1007 As String = "Prima di visualizzare le competenze da calcolo bancario è necessario procedere al relativo calcolo, vuoi continuare?"
    Public Const MSG0x1008 As String = "Prima di effettuare il calcolo bancario è necessario procedere all'aggiornamento del conto storico complessivo, vuoi continuare?"
    Public Const MSG0x1009 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il calcolo bancario?"
    Public Const MSG0x100A As String = "Vuoi procedere al calcolo bancario delle competenze?"
    ''' <summary>
    ''' MSG0x100B and MSG0x100C end with 'il file ', so a file name is appended. MSG0x100E and
    ''' MSG0x100F are the runtime-error variants of loading and saving the project.
    ''' </summary>
    Public Const MSG0x100B As String = "Il caricamento dei dati del progetto non è andato a buon fine, controllare il file "
    Public Const MSG0x100C As String = "Il caricamento dei dati del progetto è terminato con alcune eccezioni." & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x100D As String = "Il salvataggio dei dati del progetto non è andato a buon fine."
    Public Const MSG0x100E As String = "Errore di runtime nel caricamento dei dati del progetto."
    Public Const MSG0x100F As String = "Errore di runtime nel salvataggio dei dati del progetto."
    ''' <summary>
    ''' States a required order: the recalculation needs the bank calculation first, for the
    ''' intra/extra credit-line split of bank competences.
    ''' </summary>
    Public Const MSG0x1013 As String = "Prima di effettuare il ricalcolo è necessario procedere al calcolo bancario per il calcolo intra/extra fido delle competenze bancarie. Vuoi procedere?"
    Public Const MSG0x1015 As String = "Prima di visualizzare le competenze da ricalcolo è necessario procedere all'aggiornamento del conto storico complessivo e poi al ricalcolo, vuoi continuare?"
    Public Const MSG0x1016 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il ricalcolo e vederne le competenze?"
    Public Const MSG0x1017 As String = "Prima di visualizzare le competenze da ricalcolo è necessario procedere al relativo calcolo, vuoi continuare?"
    Public Const MSG0x1018 As String = "Prima di effettuare il ricalcolo è necessario procedere all'aggiornamento del conto storico complessivo, vuoi continuare?"
    Public Const MSG0x1019 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il ricalcolo?"
    Public Const MSG0x101A As String = "Vuoi procedere al ricalcolo delle competenze?"
    ''' <summary>
    ''' MSG0x1024 to MSG0x1028 guard the usury analysis in turn: no quarters with competence data, a
    ''' historical account or bank calculation not up to date, and finally an offer to check the
    ''' credit-line data.
    ''' </summary>
    Public Const MSG0x1024 As String = "Non ci sono trimestri inseriti (almeno nei dati di competenza) per esaminare i dati di usura."
    Public Const MSG0x1025 As String = "Prima di esaminare i dati di usura è necessario procedere all'aggiornamento del conto storico complessivo e poi al calcolo bancario, vuoi continuare?"
    Public Const MSG0x1026 As String = "Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il calcolo bancario ed esaminare i dati di usura?"
    Public Const MSG0x1027 As String = "Prima di esaminare i dati di usura è necessario procedere al calcolo bancario, vuoi continuare?"
    Public Const MSG0x1028 As String = "Vuoi verificare i dati di fido inseriti nei parametri di ricalcolo prima di esaminare i dati di usura?"
    ''' <summary>
    ''' Says that changes to historical data files are permanent, and that the original files return
    ''' only by deleting the modified ones and repairing the installation.
    ''' </summary>
    Public Const MSG0x1031 As String = "Le modifiche sui file dei dati storici sono permanenti. In caso di necessità, ELIMINARE i file modificati ed effettuare il ripristino dell'installazione per ricaricare i file originari."
    Public Const MSG0x1040 As String = "Per inserire nel riepilogo anche il confronto degli interessi creditori è necessario effettuare ora il calcolo bancario. Vuoi procedere?"
    Public Const MSG0x1041 As String = "Il salvataggio su file di testo dell'estratto conto rettificato completo non è andato a buon fine."
    ''' <summary>
    ''' MSG0x1051 to MSG0x1054 report the bank calculation's mode with respect to extracting
    ''' (enucleazione) the debit competences computed by the bank. Two texts report a switch between
    ''' CON and SENZA, and two confirm the currently valid mode.
    ''' </summary>
    Public Const MSG0x1051 As String = "ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati CON enucleazione delle competenze a debito calcolate dalla banca mentre adesso no."
    Public Const MSG0x1052 As String = "ATTENZIONE: i dati del calcolo bancario sono cambiati, in quanto precedentemente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca mentre adesso si."
    Public Const MSG0x1053 As String = "ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati CON enucleazione delle competenze a debito calcolate dalla banca."
    Public Const MSG0x1054 As String = "ATTENZIONE: i dati del calcolo bancario sono ora validi e calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca."
    ''' <summary>
    ''' MSG0x1060 and MSG0x1061 mirror each other. Each states the current mode and offers to
    ''' examine the data in the other one, because the text says the usury analysis draws on both
    ''' modes.
    ''' </summary>
    Public Const MSG0x1060 As String = "ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf & "I dati del calcolo bancario sono attualmente calcolati CON enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf & "Vuoi invece esaminare i dati SENZA enucleazione delle competenze a debito calcolate dalla banca?"
    Public Const MSG0x1061 As String = "ATTENZIONE: nell'analisi dell'usura è utilizzata un'origine diversa per i numeri/max scoperto e per le competenze (interessi/CMS/spese), facendo riferimento sia al calcolo bancario CON enucleazione sia calcolo bancario SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf & "I dati del calcolo bancario sono attualmente calcolati SENZA enucleazione delle competenze a debito calcolate dalla banca." & vbCrLf & vbCrLf & "Vuoi invece esaminare i dati CON enucleazione delle competenze a debito calcolate dalla banca?"
    ''' <summary>
    ''' The 0x1070, 0x1071 and 0x1072 pairs frame a project name: the a part ends with '(' and the b
    ''' part starts with ')?'. For example, MSG0x1071a &amp; "P1" &amp; MSG0x1071b reads ...progetto
    ''' corrente (P1)? followed by the explanation of Si, No and Annulla. The a parts are identical,
    ''' and only the b parts differ: reset, opening or exit.
    ''' </summary>
    Public Const MSG0x1070a As String = "Salvare le modifiche al progetto corrente ("
    Public Const MSG0x1070b As String = ")?" & vbCrLf & vbCrLf & "Premere 'Si' per salvare il progetto corrente prima di procedere al reset totale. Premere 'No' per procedere al reset totale senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'operazione di reset totale e rimanere sul progetto corrente."
    Public Const MSG0x1071a As String = "Salvare le modifiche al progetto corrente ("
    Public Const MSG0x1071b As String = ")?" & vbCrLf & vbCrLf & "Premere 'Si' per salvare il progetto corrente prima di procedere all'apertura. Premere 'No' per procedere all'apertura senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'operazione di apertura e rimanere sul progetto corrente."
    Public Const MSG0x1072a As String = "Salvare le modifiche al progetto corrente ("
    Public Const MSG0x1072b As String = ")?" & vbCrLf & vbCrLf & "Premere 'Si' per salvare il progetto corrente prima di uscire. Premere 'No' per uscire senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'uscita e rimanere sul progetto corrente."
    ''' <summary>
    ''' MSG0x1081 and MSG0x1082 ask whether to load the competence sequence and the movement
    ''' sequence. MSG0x1091 asks about filling the starting balances from the loaded movements,
    ''' which also updates the historical account.
    ''' </summary>
    Public Const MSG0x1081 As String = "Vuoi caricare anche la sequenza delle competenze?" & vbCrLf & "(riservato agli Istituti di Credito che utilizzano il software)"
    Public Const MSG0x1082 As String = "Vuoi caricare anche la sequenza dei movimenti?"
    Public Const MSG0x1091 As String = "Vuoi aggiornare automaticamente il saldo iniziale di ciascun trimestre utilizzando le informazioni caricate dalla sequenza movimenti nel conto storico complessivo (il quale sarà aggiornato)?"
    Public Const MSG0x1092 As String = "L'aggiornamento preventivo del conto storico complessivo non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    Public Const MSG0x1093 As String = "L'aggiornamento automatico dei saldi iniziali non è andato a buon fine. Alcuni dati potrebbero essere andati persi."
    ''' <summary>
    ''' MSG0x3A01 to MSG0x3A05 list the bank calculation failures: no account, account not updated,
    ''' no valid quarters, overflow, and runtime error. MSG0x9F01 to MSG0x9F05 give the same list
    ''' for the recalculation.
    ''' </summary>
    Public Const MSG0x3A01 As String = "Non è stato indicato alcun conto valido su cui effettuare il calcolo bancario."
    Public Const MSG0x3A02 As String = "Il conto su cui effettuare il calcolo bancario non è stato ancora aggiornato."
    Public Const MSG0x3A03 As String = "Il conto su cui effettuare il calcolo bancario risulta aggiornato ma non ci sono trimestri validi e aggiornati su cui effettuare il calcolo."
    Public Const MSG0x3A04 As String = "Errore di overflow: la procedura di calcolo bancario non è andata a buon fine."
    Public Const MSG0x3A05 As String = "Errore di runtime: la procedura di calcolo bancario non è andata a buon fine."
    ''' <summary>
    ''' States the rule used when quarters in one accounting period have different parameters: the
    ''' last quarter of the period is the reference. MSG0x9F06 states the same rule for the
    ''' recalculation.
    ''' </summary>
    Public Const MSG0x3A06 As String = "All'interno di uno stesso periodo di contabilizzazione sono stati stati riscontrati dei trimestri aventi parametri differenti per il calcolo bancario. In tal caso è stato preso come riferimento l'ultimo trimestre del periodo."
    Public Const MSG0x3A07 As String = "L'associazione delle competenze cartacee ai movimenti del conto non è andata a buon fine. Vuoi proseguire comunque?"
    ''' <summary>
    ''' Ends with 'pari a ', so the count of orphan rates is appended, meaning rates whose effective
    ''' date precedes the first credit line defined.
    ''' </summary>
    Public Const MSG0x3A08 As String = "Nella definizione dei limiti di fido alcuni tassi hanno decorrenza antecedente al primo fido definito. Il numero dei tassi orfani è pari a "
    ''' <summary>
    ''' MSG0x3A09_a and MSG0x3A09_b surround a period label: 'ATTENZIONE: in ' + label + the text
    ''' about a debit reversal for lower credit interest in earlier quarters. MSG0x9F0B_a and
    ''' MSG0x9F0B_b repeat the frame, naming the recalculation instead of the bank calculation.
    ''' </summary>
    Public Const MSG0x3A09_a As String = "ATTENZIONE: in "
    Public Const MSG0x3A09_b As String = " è stato rilevato uno storno in dare per minori interessi creditori calcolati nei trimestri precedenti." & vbCrLf & "Si consiglia di verificare nel calcolo bancario la presenza di eventuali crediti d'imposta."
    ''' <summary>
    ''' MSG0x3A0A and MSG0x3A0B report numbers or bases with no rate assigned and point to the
    ''' effective dates in the quarterly competence elements. MSG0x9F0C and MSG0x9F0D point to the
    ''' recalculation parameters instead.
    ''' </summary>
    Public Const MSG0x3A0A As String = "ATTENZIONE: nel calcolo bancario si registrano dei numeri debitori/creditori cui non è associato alcun tasso di interesse: controllare le decorrenze dei tassi inserite in 'Elementi competenze' dei dati trimestrali."
    Public Const MSG0x3A0B As String = "ATTENZIONE: nel calcolo bancario si registrano delle basi di calcolo per CMS cui non è associata alcuna aliquota: controllare le decorrenze delle aliquote inserite in 'Elementi competenze' dei dati trimestrali."
    ''' <summary>
    ''' Overflow and runtime texts for the interest procedure (debit, credit, CMS), separate from
    ''' MSG0x3A04 and MSG0x3A05, which cover the whole bank calculation.
    ''' </summary>
    Public Const MSG0x3A14 As String = "Errore di overflow: la procedura di calcolo degli interessi (debitori, creditori, CMS) non è andata a buon fine."
    Public Const MSG0x3A15 As String = "Errore di runtime: la procedura di calcolo degli interessi (debitori, creditori, CMS) non è andata a buon fine."
    Public Const MSG0x3A21 As String = "Non è possibile eseguire il calcolo bancario." & vbCrLf & vbCrLf & "Codice errore: "
    Public Const MSG0x9F01 As String = "Non è stato indicato alcun conto e/o parametri validi con cui effettuare il ricalcolo."
    Public Const MSG0x9F02 As String = "Il conto su cui effettuare il ricalcolo non è stato ancora aggiornato."
    Public Const MSG0x9F03 As String = "Il conto su cui effettuare il ricalcolo risulta aggiornato ma non ci sono trimestri validi e aggiornati su cui effettuare il calcolo."
    Public Const MSG0x9F04 As String = "Errore di overflow: la procedura di ricalcolo non è andata a buon fine."
    Public Const MSG0x9F05 As String = "Errore di runtime: la procedura di ricalcolo non è andata a buon fine."
    Public Const MSG0x9F06 As String = "All'interno di uno stesso periodo di contabilizzazione sono stati stati riscontrati dei trimestri aventi parametri differenti per il ricalcolo. In tal caso è stato preso come riferimento l'ultimo trimestre del periodo."
    Public Const MSG0x9F07 As String = "Non è stato indicato alcun oggetto valido associato alle funzioni di calcolo bancario."
    Public Const MSG0x9F08 As String = "Non è possibile eseguire il ricalcolo." & vbCrLf & vbCrLf & "Codice errore: "
    ''' <summary>
    ''' Ends with 'pari a ', so a number of rows is appended. The text says the licence credit drops
    ''' by that many rows if the user continues.
    ''' </summary>
    Public Const MSG0x9F0A As String = "ATTENZIONE: se si prosegue il credito dell'attuale licenza verrà decrementato di un numero di righe pari a "
    Public Const MSG0x9F0B_a As String = "ATTENZIONE: in "
    Public Const MSG0x9F0B_b As String = " è stato rilevato uno storno in dare per minori interessi creditori calcolati nei trimestri precedenti." & vbCrLf & "Si consiglia di verificare nel ricalcolo la presenza di eventuali crediti d'imposta."
    Public Const MSG0x9F0C As String = "ATTENZIONE: nel ricalcolo si registrano dei numeri debitori/creditori cui non è associato alcun tasso di interesse: controllare le decorrenze dei tassi inserite in 'Elementi competenze' dei parametri di ricalcolo."
    Public Const MSG0x9F0D As String = "ATTENZIONE: nel ricalcolo si registrano delle basi di calcolo per CMS cui non è associata alcuna aliquota: controllare le decorrenze delle aliquote inserite in 'Elementi competenze' dei parametri di ricalcolo."

    ''' <summary>
    ''' MSG0x5B01 to MSG0x5B13 report loading with no valid data, or with exceptions, for scalar,
    ''' movements and competence accounts. Each ends with 'il file ', so a file name follows.
    ''' </summary>
    Public Const MSG0x5B01 As String = "Nessun dato valido è stato caricato per questo conto scalare." & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x5B02 As String = "Nessun dato valido è stato caricato per questo conto movimenti." & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x5B11 As String = "Il caricamento di questo conto scalare è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x5B12 As String = "Il caricamento di questo conto movimenti è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    Public Const MSG0x5B13 As String = "Il caricamento di questo conto competenze è terminato con alcune eccezioni" & vbCrLf & vbCrLf & "Vuoi controllare ora il file "
    ''' <summary>
    ''' MSG0x5B20 and MSG0x5B21 report that the effective date of the BOT rate or of the legal rate
    ''' is missing from the program archive. MSG0x5C01 to MSG0x5C03 report failures to add
    ''' historical BOT credit, BOT debit and legal rates to the list.
    ''' </summary>
    Public Const MSG0x5B20 As String = "La decorrenza del tasso BOT non è presente nell'archivio del programma."
    Public Const MSG0x5B21 As String = "La decorrenza del tasso legale non è presente nell'archivio del programma."
    Public Const MSG0x5C01 As String = "L'inserimento in elenco dei tassi storici BOT a credito non è andato a buon fine."
    Public Const MSG0x5C02 As String = "L'inserimento in elenco dei tassi storici BOT a debito non è andato a buon fine."
    Public Const MSG0x5C03 As String = "L'inserimento in elenco dei tassi storici legali non è andato a buon fine."
    ''' <summary>
    ''' MSG0xFE01 to MSG0xFE03 end with 'al ', so the adjusted date is appended. The texts state the
    ''' rule: a date not falling on a quarter end is moved or brought forward to one, and in some
    ''' periods it must be a year end instead.
    ''' </summary>
    Public Const MSG0xFE01 As String = "Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al "
    Public Const MSG0xFE02 As String = "Non coincidendo con la data di fine anno, necessaria in questo periodo, la data di passaggio è stata spostata al "
    Public Const MSG0xFE03 As String = "Non coincidendo con la data di fine trimestre, la data di decorrenza è stata anticipata al "

    ''' <summary>
    ''' MSG0x7401 to MSG0x740E cover usury data: save failure, applying a setting to all visible
    ''' quarters, licence limits, and adjustments that bring quarterly competences back under the
    ''' usury threshold.
    ''' </summary>
    Public Const MSG0x7401 As String = "Il salvataggio dei dati relativi all'usura non è andato a buon fine."
    Public Const MSG0x7402 As String = "Vuoi utilizzare questa impostazione per tutti i trimestri visibili?"
    Public Const MSG0x7403 As String = "Vuoi utilizzare questa impostazione per il caricamento dei dati in tutti i trimestri visibili?"
    Public Const MSG0x7404 As String = "Il ricalcolo non è disponibile con questa licenza del software."
    Public Const MSG0x7405 As String = "ATTENZIONE: la modifica manuale dei valori relativi all'accordato/max. scoperto non modifica automaticamente la ripartizione nei trimestri (di uno stesso anno) delle CMS calcolate con periodicità annuale."
    ''' <summary>
    ''' Warns that computing adjustment movements for the usury threshold changes the list of
    ''' reversal movements in the recalculation parameters.
    ''' </summary>
    Public Const MSG0x7406 As String = "Vuoi procedere al calcolo dei movimenti di rettifica delle competenze trimestrali per il rientro nella soglia di usura?" & vbCrLf & vbCrLf & "ATTENZIONE: ciò comporterà una modifica della lista dei movimenti di storno nei parametri del ricalcolo."
    ''' <summary>
    ''' States the blocking case, a granted amount or maximum overdraft of 0, and two ways out:
    ''' raise that value by hand, or cancel annualized and non-annualized charges through
    ''' adjustments in earlier quarters.
    ''' </summary>
    Public Const MSG0x7407 As String = "ATTENZIONE: la rettifica per il rientro nella soglia di usura NON è possibile in quanto l'accordato/max. scoperto è pari a 0. Provare ad aumentare manualmente il valore dell'accordato/max. scoperto ovvero ad annullare gli oneri annualizzati e non annualizzati agendo sulle rettifiche dei trimestri precedenti."
    ''' <summary>
    ''' Asks whether to zero every non-zero adjustment first. The text explains that otherwise the
    ''' existing non-zero adjustments stay as they are whenever they already allow a return under
    ''' the threshold.
    ''' </summary>
    Public Const MSG0x7408 As String = "Vuoi porre preliminarmente a 0 tutte le rettifiche non nulle prima di procedere alla verifica e all'eventuale riconduzione a soglia?" & vbCrLf & vbCrLf & "ATTENZIONE: in caso contrario, le rettifiche non nulle già presenti resteranno inalterate qualora esse consentano la riconduzione a soglia."
    Public Const MSG0x7409 As String = "Vuoi procedere all'annullamento di tutte le rettifiche delle competenze?"
    Public Const MSG0x740A As String = "Vuoi procedere anche all'annullamento dei movimenti di storno calcolati per la rettifica nel ricalcolo?"
    ''' <summary>
    ''' MSG0x740B and MSG0x740C are the two outcomes after a failed recalculation: either the bank
    ''' calculation data were restored, or restoring them also failed. MSG0x740C ends with a colon,
    ''' so the error text is appended, and it states that the application then terminates.
    ''' </summary>
    Public Const MSG0x740B As String = "ATTENZIONE: il ricalcolo, necessario per l'aggiornamento dei dati visualizzati, non è andato a buon fine. Pertanto sono stati recuperati i dati ottenuti precedentemente per il calcolo bancario."
    Public Const MSG0x740C As String = "ATTENZIONE: il ricalcolo, necessario per l'aggiornamento dei dati visualizzati, non è andato a buon fine. Si è quindi tentato di recuperare i dati ottenuti precedentemente per il calcolo bancario ma si è verificato il seguente errore, pertanto l'applicazione verrà terminata:"
    Public Const MSG0x740D As String = "Vuoi procedere al calcolo dei movimenti di storno per la rettifica nel ricalcolo?"
    Public Const MSG0x740E As String = "Errore nell'aggiornamento (riga per riga) dei parametri di usura"

    ''' <summary>
    ''' Declared as a field rather than a Const because a VB constant needs a compile-time value,
    ''' while My.Application.Info.Title is read from the assembly information at run time. As a
    ''' writable Public field, it can be assigned by any code, and the new value is seen wherever it
    ''' is read afterwards.
    ''' </summary>
    Public MSG0x0000 As String = My.Application.Info.Title
End Module
