' Holds the bank calculation parameters: a creditor switch date, a flag for capitalising at that
' switch, and a value-date offset kept at 0 or 1. The values are set through CommittData or read
' by Load from a tagged block of text, which Save writes in the same order. The shared
' Definisci_periodi routine uses a switch date and flag of the same kind to build two period
' lists. The debit/CMS/expenses list has one quarter per period. In the creditor list, years
' before the switch year become whole-year periods and the switch year is cut at the switch
' quarter. Dispose only sets a flag, and only CommittData checks it.
Option Explicit On
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Bitmap

Public Class dati_calcolo_banca
    Implements IDisposable

    ''' <summary>
    ''' Once set, CommittData throws ObjectDisposedException; Load and Save do not test this flag.
    ''' </summary>
    Protected disposed As Boolean = False

    ''' <summary>
    ''' Nothing is released here; the only effect is to mark the instance disposed, so later calls
    ''' to CommittData fail.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
        End If
        Me.disposed = True
    End Sub

#Region " IDisposable "
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Starts at DEFAULT_SOGLIA_PERIODO_CREDITORI and is replaced only by CommittData or by Load.
    ''' </summary>
    Private m_soglia_passaggio_creditori As Date = DEFAULT_SOGLIA_PERIODO_CREDITORI
    Public ReadOnly Property soglia_passaggio_creditori() As Date
        Get
            Return m_soglia_passaggio_creditori
        End Get
    End Property
    Private m_capital_variazione_creditori As Boolean = False
    Public ReadOnly Property capital_variazione_creditori() As Boolean
        Get
            Return m_capital_variazione_creditori
        End Get
    End Property
    ''' <summary>
    ''' Kept at 0 or 1: CommittData turns any nonzero value into 1, and Load rejects negatives and
    ''' clamps values above 1.
    ''' </summary>
    Private m_offset_decorrenza As Integer = 0
    Public ReadOnly Property offset_decorrenza() As Integer
        Get
            Return m_offset_decorrenza
        End Get
    End Property

    ''' <summary>
    ''' Returns True whenever the object is not disposed; ret is never set to False.
    ''' </summary>
    Public Function CommittData(ByVal lsoglia_passaggio_creditori As Date, ByVal lcapital_variazione_creditori As Boolean, ByVal loffset_decorrenza As Integer) As Boolean
        If Me.disposed Then Throw New ObjectDisposedException(Me.GetType().ToString(), "dati_calcolo_banca.CommittData(): This object has been disposed.")
        Dim ret As Boolean = True

        m_soglia_passaggio_creditori = lsoglia_passaggio_creditori
        m_capital_variazione_creditori = lcapital_variazione_creditori
        ' Every nonzero input maps to 1, negatives included, so -3 and 5 both store 1, whereas
        ' Load rejects a negative.
        If loffset_decorrenza = 0 Then
            m_offset_decorrenza = 0
        Else
            m_offset_decorrenza = 1
        End If

        Return ret
    End Function

    ''' <summary>
    ''' The ByRef lists are replaced with new instances, so callers get fresh lists. Both lists
    ''' start at year ANNO_OFFSET, quarter 1, and reach up to the capitalisation quarter found for
    ''' l_ultima_data_possibile, that quarter included.
    ''' </summary>
    Public Shared Sub Definisci_periodi(ByVal l_ultima_data_possibile As Date, ByRef lista_periodi_Creditori As List(Of dati_periodo), ByRef lista_periodi_DebCMSSpese As List(Of dati_periodo), ByVal lsoglia_passaggio_creditori As Date, ByVal lcapital_var_creditori As Boolean)

        ' The old list is cleared before the reference is dropped, so any other holder of that
        ' same list object also sees it empty.
        If Not IsNothing(lista_periodi_DebCMSSpese) Then
            If lista_periodi_DebCMSSpese.Count > 0 Then
                lista_periodi_DebCMSSpese.Clear()
            End If
            lista_periodi_DebCMSSpese = Nothing
        End If
        lista_periodi_DebCMSSpese = New List(Of dati_periodo)

        If Not IsNothing(lista_periodi_Creditori) Then
            If lista_periodi_Creditori.Count > 0 Then
                lista_periodi_Creditori.Clear()
            End If
            lista_periodi_Creditori = Nothing
        End If
        lista_periodi_Creditori = New List(Of dati_periodo)

        Dim l_anno_partenza_creditori As Integer
        Dim l_quarto_partenza_creditori As Byte
        Dim l_anno_corrente As Integer
        Dim l_quarto_corrente As Integer

        Dim l_anno_fine As Integer
        Dim l_quarto_iniziale As Byte
        ' Returns through ByRef the end year and quarter that bound both loops below;
        ' l_quarto_iniziale holds the end quarter.
        calcolatore_banca.trova_trimestre_capitalizzazione(l_ultima_data_possibile, l_anno_fine, l_quarto_iniziale)

        ' DEBITI, CMS, SPESE
        l_anno_corrente = 0
        l_quarto_corrente = 0
        ' The cursor is a year index from ANNO_OFFSET plus a 0-based quarter index; the loop stops
        ' once ComparaPeriodi gives a positive result for the cursor against the end period.
        While (True)
            If (comparatore.ComparaPeriodi((l_anno_corrente + ANNO_OFFSET), CByte(l_quarto_corrente + 1), l_anno_fine, l_quarto_iniziale) > 0) Then
                Exit While
            End If
            ' Hard stop once the cursor is more than 200 years past the start, even if the end
            ' period is never reached.
            If l_anno_corrente > 200 Then
                Exit While
            End If

            ' Each debit period covers a single quarter and capitalises in that same quarter; the
            ' quarter index is advanced inside the With block.
            Dim l_periodo As New dati_periodo
            With l_periodo
                .saldo_scalare_finale = 0
                .anno_iniziale = l_anno_corrente + ANNO_OFFSET
                .quarto_iniziale = CByte(l_quarto_corrente + 1)
                .anno_finale = .anno_iniziale
                .quarto_finale = .quarto_iniziale
                .anno_capital = .anno_iniziale
                .quarto_capital = .quarto_iniziale
                l_quarto_corrente += 1
            End With
            lista_periodi_DebCMSSpese.Add(l_periodo)

            ' Wraps after the fourth quarter: index 3 builds quarter 4, becomes 4, then moves to
            ' the next year with index 0.
            If l_quarto_corrente > 3 Then
                l_anno_corrente += 1
                l_quarto_corrente = 0
            End If
        End While

        ' CREDITORI
        ' prendo il trimestre della soglia
        dati_trimestre.trova_trimestre_solare(lsoglia_passaggio_creditori, l_anno_partenza_creditori, l_quarto_partenza_creditori)

        ' controllo che la data capitalizzazione sia anteriore della data massima, caso raro ma che capita anche col tasso trimestrale
        If comparatore.ComparaPeriodi(l_anno_partenza_creditori, l_quarto_partenza_creditori, l_anno_fine, l_quarto_iniziale) > 0 Then
            ' A switch quarter later than the end quarter is pulled back to the end, so the
            ' boundary branch below can still be reached.
            l_anno_partenza_creditori = l_anno_fine
            l_quarto_partenza_creditori = l_quarto_iniziale
        End If

        l_anno_corrente = 0
        l_quarto_corrente = 0
        While (True)
            If (comparatore.ComparaPeriodi((l_anno_corrente + ANNO_OFFSET), CByte(l_quarto_corrente + 1), l_anno_fine, l_quarto_iniziale) > 0) Then
                Exit While
            End If
            If l_anno_corrente > 200 Then
                Exit While
            End If

            Dim l_periodo As New dati_periodo
            With l_periodo
                .saldo_scalare_finale = 0

                ' qui comparo con la data in cui il tasso creditori diventa variabile
                If (l_anno_corrente + ANNO_OFFSET) < l_anno_partenza_creditori Then
                    ' anno in cui il cursore è minore della data di switch del tasso creditori
                    .anno_iniziale = l_anno_corrente + ANNO_OFFSET
                    ' Before the switch year the whole year becomes one period, Q1 to Q4,
                    ' capitalised in Q4, and the cursor jumps straight to the next year.
                    .quarto_iniziale = 1
                    .anno_finale = .anno_iniziale
                    .quarto_finale = 4
                    .anno_capital = .anno_iniziale
                    .quarto_capital = 4

                    l_anno_corrente += 1
                    l_quarto_corrente = 0
                ElseIf (l_anno_corrente + ANNO_OFFSET = l_anno_partenza_creditori And CByte(l_quarto_corrente + 1) <= l_quarto_partenza_creditori) Then

                    ' anno di confine tra i due tassi, qui controllo anche se la data capitalizzazione coincide o meno con l'ultimo trimestre allo stato precedente
                    .anno_iniziale = l_anno_partenza_creditori
                    ' This is the switch year, entered at quarter index 0. One period covers Q1 up
                    ' to the switch quarter. With the flag set it capitalises at the switch
                    ' quarter. Otherwise it capitalises in Q4 if the year is before the end year,
                    ' or else at the end quarter. Example: switch 2010 Q2, flag off, end 2012 Q1
                    ' gives 2010 Q1–Q2 capitalised 2010 Q4.
                    .quarto_iniziale = 1
                    .anno_finale = .anno_iniziale
                    .quarto_finale = l_quarto_partenza_creditori
                    .anno_capital = l_anno_partenza_creditori
                    If lcapital_var_creditori Then
                        .quarto_capital = l_quarto_partenza_creditori
                    Else
                        If .anno_finale < l_anno_fine Then
                            ' da diminuire a 4 visto che prima non può capitalizzare
                            .quarto_capital = 4
                        Else
                            ' in questo caso c'è pareggiamento della data di capital durante il trimestre, l'utilizzo di quella massima
                            .quarto_capital = l_quarto_iniziale
                        End If
                    End If

                    ' The next period starts at the quarter after the switch. A switch in Q4 sets
                    ' the index to 4, which wraps to the next year below.
                    l_quarto_corrente = l_quarto_partenza_creditori


                Else
                    ' anni successivi al periodo variabile del tasso creditori, creo un nuovo periodo, solo se sono al trimestre in questione
                    .anno_iniziale = l_anno_corrente + ANNO_OFFSET
                    ' After the switch, creditor periods are single quarters, as in the debit
                    ' list.
                    .quarto_iniziale = CByte(l_quarto_corrente + 1)
                    .anno_finale = .anno_iniziale
                    .quarto_finale = .quarto_iniziale
                    .anno_capital = .anno_iniziale
                    .quarto_capital = .quarto_iniziale

                    l_quarto_corrente += 1

                End If
            End With

            lista_periodi_Creditori.Add(l_periodo)

            If l_quarto_corrente > 3 Then
                l_anno_corrente += 1
                l_quarto_corrente = 0
            End If
        End While
    End Sub

    ''' <summary>
    ''' Scans for a line equal to INIZIO_PARAMETRI_BANCA (trimmed, case-insensitive), then requires
    ''' four lines in order: date, boolean flag, integer offset and the end tag. If the stream ends
    ''' before the start tag, it returns True and changes nothing. row_index counts every line read,
    ''' for the log messages. Fields are written as each value parses, so a failure part way leaves
    ''' earlier fields already updated. Any exception returns False.
    ''' </summary>
    Public Function Load(ByVal FileReader As StreamReader, ByVal versione As TIPO_VERSIONE_FILE, ByVal numeric As Boolean, Optional ByVal logFileWriter As StreamWriter = Nothing, Optional ByRef row_index As Long = 0) As Boolean
        Dim inputLine As String
        Try
            While (True)
                inputLine = FileReader.ReadLine()
                row_index += 1
                ' With VB string equality, Nothing compares equal to an empty string, so a blank
                ' line also passes this test.
                If (inputLine = Nothing) Then
                    If Not IsNothing(logFileWriter) Then
                    End If
                    Return True
                End If

                If String.Compare(inputLine.Trim, "INIZIO_PARAMETRI_BANCA", True) = 0 Then
                    inputLine = FileReader.ReadLine()
                    row_index += 1
                    If (inputLine = Nothing) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: soglia passaggio creditori non trovata")
                        End If
                        Return False
                    End If
                    ' Date.TryParse writes straight into the field, so a failed parse leaves it at
                    ' Date.MinValue before False is returned.
                    If Not (Date.TryParse(inputLine, m_soglia_passaggio_creditori)) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: soglia passaggio creditori non valida")
                        End If
                        Return False
                    End If

                    inputLine = FileReader.ReadLine()
                    row_index += 1
                    If (inputLine = Nothing) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: flag capitalizza subito alla variazione non trovato")
                        End If
                        Return False
                    End If
                    If Not (funzioni_generali.Boolean_TryParse(inputLine, m_capital_variazione_creditori)) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: flag capitalizza subito alla variazione non valido")
                        End If
                        Return False
                    End If

                    inputLine = FileReader.ReadLine()
                    row_index += 1
                    If (inputLine = Nothing) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: offset decorrenza non trovato")
                        End If
                        Return False
                    End If
                    ' A value that does not parse, or is negative, stops the load with False.
                    If Not (Integer.TryParse(inputLine, m_offset_decorrenza)) OrElse m_offset_decorrenza < 0 Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: offset decorrenza non valido")
                        End If
                        Return False
                    End If
                    ' Values above 1 are accepted but stored as 1 with a warning; for example, 3
                    ' is stored as 1.
                    If m_offset_decorrenza > 1 Then
                        m_offset_decorrenza = 1
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", ATTENZIONE nel caricamento dei parametri calcolo banca: trovato offset decorrenza maggiore 1, interpretato come saldo del giorno precedente (valore 1)")
                        End If
                    End If

                    inputLine = FileReader.ReadLine()
                    row_index += 1
                    ' OrElse stops Trim from being called when the stream has already ended.
                    If (inputLine = Nothing OrElse String.Compare(inputLine.Trim, "FINE_PARAMETRI_BANCA", True) <> 0) Then
                        If Not IsNothing(logFileWriter) Then
                            logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri calcolo banca: non trovato TAG 'FINE_PARAMETRI_BANCA'")
                        End If
                        Return False
                    End If
                    Exit While
                End If
            End While


            Return True

        Catch e As Exception
            If Not IsNothing(logFileWriter) Then
                logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore di runtime nel caricamento dei parametri calcolo banca")
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the five-line block that Load expects: start tag, date in DTFI.ShortDatePattern, flag
    ''' as "1"/"0" when numeric is set or as Boolean.ToString otherwise, offset, and end tag. An
    ''' exception returns False, but lines already written stay in the stream.
    ''' </summary>
    Public Function Save(ByVal fileWriter As StreamWriter, ByVal numeric As Boolean) As Boolean
        Try
            fileWriter.WriteLine("INIZIO_PARAMETRI_BANCA")

            fileWriter.WriteLine(m_soglia_passaggio_creditori.ToString(DTFI.ShortDatePattern))
            If numeric Then
                If m_capital_variazione_creditori Then
                    fileWriter.WriteLine("1")
                Else
                    fileWriter.WriteLine("0")
                End If
            Else
                fileWriter.WriteLine(m_capital_variazione_creditori.ToString)
            End If
            fileWriter.WriteLine(m_offset_decorrenza.ToString())

            fileWriter.WriteLine("FINE_PARAMETRI_BANCA")
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function

End Class

''' <summary>
''' Plain holder of interest results, with every field starting at zero; nothing here keeps the
''' totals consistent, so code that fills it must keep interessi_totali equal to the sum of its two
''' parts.
''' </summary>
Public Class dettagli_competenze
    Public interessi_totali As Double = 0
    ' interessi precedenti liquidati (vengono stornati), interessi_totali = interessi_precendeti_liquidati + interessi_competenza
    Public interessi_precedenti_liquidati As Double = 0
    ' interessi di competenza (quelli che effettivamente pesano sul saldo)
    Public interessi_competenza As Double = 0.0#
    ' somma dei numerici liquidati
    Public numeri_totali As Long = 0
    Public numeri_orfani As Long = 0

End Class
