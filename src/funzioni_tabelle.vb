' Loads the usury thresholds, TEGM averages, CMS thresholds, legal rates and BOT rates from
' tab-separated text files into shared lists of dated rows. The two public loaders call inner_Load
' once per table in a fixed order and return False as soon as one load fails, so tables after the
' failing one are left as they were. inner_Load replaces the target list, skips the header line
' and parses each row into a riga_aliquota. Malformed rows are counted and reported, not fatal.
' Each finished list is sorted by date and then by limit.
Imports System
Imports AlvaVik.stringhe_messaggi
Imports System.Globalization

Module funzioni_tabelle

#Region " testo Protected "
    ''' <summary>
    ''' Each path is relative to Application.StartupPath, and each file feeds exactly one table.
    ''' </summary>
    Public Const SOGLIE_ANTICIPI_FILE As String = "Dati storici\soglie_ANTICIPI.txt"
    Public Const SOGLIE_ORDINARI_FILE As String = "Dati storici\soglie_ORDINARI.txt"
    Public Const SOGLIE_ORD_NON_AFFIDATI_FILE As String = "Dati storici\soglie_ORD_NON_AFFIDATI.txt"

    Public Const TEGM_ANTICIPI_FILE As String = "Dati storici\TEGM_ANTICIPI.txt"
    Public Const TEGM_ORDINARI_FILE As String = "Dati storici\TEGM_ORDINARI.txt"
    Public Const TEGM_ORD_NON_AFFIDATI_FILE As String = "Dati storici\TEGM_ORD_NON_AFFIDATI.txt"

    Public Const SOGLIE_CMS_FILE As String = "Dati storici\soglie_CMS.txt"

    Public Const TASSI_LEGALI_FILE As String = "Dati storici\tassi_LEGALI.txt"
    Public Const TASSI_BOT_DEBITO_FILE As String = "Dati storici\tassi_BOT_DEBITO.txt"
    Public Const TASSI_BOT_CREDITO_FILE As String = "Dati storici\tassi_BOT_CREDITO.txt"
#End Region

    ''' <summary>
    ''' Loads the seven threshold tables; a row-skipping warning still counts as success, and only
    ''' an exception inside inner_Load makes this return False.
    ''' </summary>
    Public Function Carica_soglie_usura() As Boolean

        If Not inner_Load(TABELLA_SOGLIE_ANTICIPI, _
                          SOGLIE_ANTICIPI_FILE, _
                          "caricamento delle soglie usura dei conti anticipi") Then
            Return False
        End If
        If Not inner_Load(TABELLA_SOGLIE_ORDINARI, _
                          SOGLIE_ORDINARI_FILE, _
                          "caricamento delle soglie usura dei conti ordinari") Then
            Return False
        End If
        If Not inner_Load(TABELLA_SOGLIE_ORD_NON_AFFIDATI, _
                          SOGLIE_ORD_NON_AFFIDATI_FILE, _
                          "caricamento delle soglie usura dei conti ordinari non affidati") Then
            Return False
        End If

        If Not inner_Load(TABELLA_TEGM_ANTICIPI, _
                          TEGM_ANTICIPI_FILE, _
                          "caricamento delle soglie TEGM dei conti anticipi") Then
            Return False
        End If
        If Not inner_Load(TABELLA_TEGM_ORDINARI, _
                          TEGM_ORDINARI_FILE, _
                          "caricamento delle soglie TEGM dei conti ordinari") Then
            Return False
        End If
        If Not inner_Load(TABELLA_TEGM_ORD_NON_AFFIDATI, _
                          TEGM_ORD_NON_AFFIDATI_FILE, _
                          "caricamento delle soglie TEGM dei conti ordinari non affidati") Then
            Return False
        End If

        If Not inner_Load(TABELLA_SOGLIE_CMS, _
                          SOGLIE_CMS_FILE, _
                          "caricamento delle soglie usura delle CMS") Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same fail-fast sequence as Carica_soglie_usura, for the three legal and BOT rate tables.
    ''' </summary>
    Public Function Carica_tassi_bot_legali() As Boolean

        If Not inner_Load(TABELLA_TASSI_LEGALI, _
                          TASSI_LEGALI_FILE, _
                          "caricamento dei tassi legali") Then
            Return False
        End If
        If Not inner_Load(TABELLA_TASSI_BOT_DEBITO, _
                          TASSI_BOT_DEBITO_FILE, _
                          "caricamento dei tassi BOT a debito") Then
            Return False
        End If
        If Not inner_Load(TABELLA_TASSI_BOT_CREDITO, _
                          TASSI_BOT_CREDITO_FILE, _
                          "caricamento dei tassi BOT a credito") Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' One parsed row: data is the start date, aliquota is the percentage divided by 100, and
    ''' limite is the third field times 1,000,000, or Long.MaxValue when it is absent or unlimited.
    ''' </summary>
    Public Structure riga_aliquota
        Dim data As Date
        Dim aliquota As Double
        Dim limite As Long
    End Structure
    ''' <summary>
    ''' Tabella is ByRef because the list object is replaced, not just refilled. Because the
    ''' replacement happens after the header is read, an exception while parsing rows leaves the
    ''' caller holding the rows parsed so far.
    ''' </summary>
    Private Function inner_Load(ByRef Tabella As List(Of riga_aliquota), _
                                     ByVal file_name As String, _
                                     ByVal descrizione As String) As Boolean
        Dim data As Date
        Dim aliquota As Double
        Dim posizione, mancati_caricamenti As Integer
        Dim fh As IO.StreamReader
        Dim riga As String
        Dim limite As Long

        fh = Nothing
        mancati_caricamenti = 0

        Try
            ' The path is built by plain concatenation, so file_name must not start with a
            ' backslash.
            fh = My.Computer.FileSystem.OpenTextFileReader( _
                            Application.StartupPath & "\" & file_name)

            If IsNothing(fh) Then
                Throw New Exception("Handle non valido del file " _
                                    & Application.StartupPath & "\" & file_name)
            End If

            riga = fh.ReadLine
            ' The first line is treated as a header and discarded; an empty file throws and the
            ' load fails.
            If IsNothing(riga) Then
                Throw New Exception("Intestazione non valida del file " _
                                    & Application.StartupPath & "\" & file_name)
            End If

            If Not IsNothing(Tabella) Then
                If Tabella.Count > 0 Then
                    Tabella.Clear()
                End If
                Tabella = Nothing
            End If
            Tabella = New List(Of riga_aliquota)

            Do

                riga = fh.ReadLine
                If IsNothing(riga) Then Exit Do
                ' Blank or whitespace-only lines are ignored without being counted as skipped.
                If String.IsNullOrEmpty(riga.Trim()) Then
                    Continue Do
                End If

                ' InStr is 1-based and returns 0 when there is no tab, so a value of 0 or 1 means
                ' either no separator or an empty date field.
                posizione = InStr(1, riga, vbTab, CompareMethod.Text)
                If posizione <= 1 Then
                    mancati_caricamenti = mancati_caricamenti + 1
                    Continue Do
                End If

                If Not CalcolaData(Left(riga, posizione - 1), data, -1) Then
                    mancati_caricamenti = mancati_caricamenti + 1
                    Continue Do
                End If

                ' Keeps the text after the first tab. For "date<TAB>12.5<TAB>5000" this leaves
                ' "12.5<TAB>5000".
                riga = Trim(Right(riga, Len(riga) - posizione))

                posizione = InStr(1, riga, vbTab, CompareMethod.Text)
                ' With no second tab the whole remainder is the rate and the limit stays
                ' unlimited. A tab right at the start means an empty rate field.
                If posizione < 1 Then
                    posizione = Len(riga) + 1
                ElseIf posizione = 1 Then
                    mancati_caricamenti = mancati_caricamenti + 1
                    Continue Do
                End If

                ' Thousands separators are not allowed in the rate. The decimal separator comes
                ' from STILE_CULTURA.
                If Not Double.TryParse(Left(riga, posizione - 1), _
                                        NumberStyles.AllowDecimalPoint Or _
                                        NumberStyles.AllowTrailingWhite Or _
                                        NumberStyles.AllowLeadingWhite Or _
                                        NumberStyles.AllowLeadingSign, _
                                        STILE_CULTURA, _
                                        aliquota) Then
                    mancati_caricamenti = mancati_caricamenti + 1
                    Continue Do
                End If

                ' Percentages from 0 to 100 inclusive are accepted. Example: 12.5 becomes 0.125 at
                ' the next step.
                If aliquota < 0 Or aliquota > 100 Then
                    mancati_caricamenti = mancati_caricamenti + 1
                    Continue Do
                End If

                aliquota = aliquota / 100

                limite = Long.MaxValue

                ' Only true when a second tab was found, meaning a limit field follows.
                If (posizione < Len(riga) + 1) Then
                    riga = Trim(Right(riga, Len(riga) - posizione))

                    riga = riga.Trim()

                    If Not String.IsNullOrEmpty(riga) Then

                        ' "nessun_limite", "nessun limite" and the text of Long.MaxValue, compared
                        ' without regard to case, all mean no limit.
                        If String.Compare(riga.Trim(), (Long.MaxValue).ToString(), True) = 0 _
                            OrElse String.Compare(riga.Trim(), "nessun_limite", True) = 0 _
                            OrElse String.Compare(riga.Trim(), Replace("nessun_limite", "_", " "), True) = 0 Then

                            limite = Long.MaxValue

                        Else

                            Dim dvalue As Double
                            If Not Double.TryParse(riga.Trim(), _
                                                   NumberStyles.AllowDecimalPoint Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowTrailingWhite _
                                                   Or NumberStyles.AllowThousands Or NumberStyles.AllowLeadingWhite, _
                                                   STILE_CULTURA, dvalue) Then
                                mancati_caricamenti = mancati_caricamenti + 1
                                Continue Do
                            End If

                            ' Values above MAX_VALUE_EURO are treated as unlimited. Smaller values
                            ' are scaled, and CLng rounds, so 1234.5678 gives 1,234,567,800.
                            If dvalue > riga_condizioni_competenza.MAX_VALUE_EURO Then
                                limite = Long.MaxValue
                            Else
                                limite = CLng(dvalue * 1000000)
                            End If

                        End If

                        ' A negative limit skips the row. A blank limit field after the tab keeps
                        ' Long.MaxValue.
                        If limite < 0 Then
                            mancati_caricamenti = mancati_caricamenti + 1
                            Continue Do
                        End If

                    End If

                End If

                Dim r As riga_aliquota
                r.data = data
                r.aliquota = aliquota
                r.limite = limite
                Tabella.Add(r)

            Loop

            ' Sorting makes row order in the file irrelevant: rows end up ascending by date, and
            ' rows on the same date are ascending by limit.
            Tabella.Sort(AddressOf ComparaTassiByDataLimite)

        Catch ex As Exception
            ' Any exception, including a missing file, ends up here; the message names the table
            ' through descrizione and the full path.
            MsgBox("Errore nel " & descrizione _
                   & vbCrLf & "File: " & Application.StartupPath _
                   & "\" & file_name _
                   & vbCrLf & "Errore: " & ex.Message, _
                   MsgBoxStyle.Critical, _
                   MSG0x0000)
            If Not IsNothing(fh) Then
                fh.Close()
            End If
            Return False
        End Try

        If Not IsNothing(fh) Then
            fh.Close()
        End If
        ' The skipped-row count is only reported here, after a successful load, and does not
        ' change the True result.
        If mancati_caricamenti > 0 Then
            MsgBox("Il " & descrizione _
                    & " è terminato con " & mancati_caricamenti.ToString() _
                    & " righe saltate a causa di errori nei dati contenuti", _
                    MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                    MSG0x0000)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Orders by date, then by limite. Rows equal in both compare as 0, and List.Sort does not keep
    ''' their file order.
    ''' </summary>
    Private Function ComparaTassiByDataLimite(ByVal x As riga_aliquota, ByVal y As riga_aliquota) As Integer
        Dim res As Integer

        res = Date.Compare(x.data, y.data)
        If res = 0 Then
            If x.limite < y.limite Then
                res = -1
            ElseIf x.limite > y.limite Then
                res = 1
            End If
        End If
        Return res
    End Function

End Module
