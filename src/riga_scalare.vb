' Holds one dated row with a saldi amount, two rettifica amounts, a nota and a messaggio, plus
' three computed columns (giorni, debitori, creditori) that only setter methods fill. load parses
' one tab-separated text line, taken from a StreamReader or from a string, into the row and
' reports failures through err_msg and a row counter. Save writes the same columns back as one
' line. Amounts are kept as Long: whole lire for lire files, or the amount times 1,000,000
' otherwise. The shared Converti_* methods rescale them in place between the two units.
Option Explicit On

Imports System.Globalization

Public Class riga_scalare

    Private m_valuta As Date 'data della variazione
    ''' <summary>
    ''' For lire files load stores whole lire; for any other currency it stores the parsed amount
    ''' times 1,000,000, so 12.5 is held as 12500000. Save passes the value through
    ''' Scala_arrotonda_EURO on that path.
    ''' </summary>
    Private m_saldi As Long = 0 '+ = 1861 = attivo, - = 1860 = passivo
    'le seguenti informazioni non sono serializzate, vengono ricalcolate al click del pulsante ricalcola_click
    Private m_giorni As Integer = 0 'numero di giorni tra un estratto ed il successivo
    ''' <summary>
    ''' giorni, debitori and creditori have read-only properties, and only SetNonEditableData and
    ''' SetAllData write them. load and Save leave them untouched.
    ''' </summary>
    Private m_debitori As Long = 0  '+ = 1860 = avere, cioè diminuisce lo scoperto
    Private m_creditori As Long = 0  '- = 1860 = dare, cioè descrive scoperto
    'le seguenti informazioni sono utilizzate solo nel risultato del calcolo
    Private m_rettifica_banca As Long = 0
    ''' <summary>
    ''' Both rettifica amounts use the same scale as m_saldi and are parsed, saved and converted
    ''' together with it.
    ''' </summary>
    Private m_rettifica_ricalcolo As Long = 0
    Private m_nota As String = ""
    ''' <summary>
    ''' HasMessaggio treats both empty and Nothing as no message. load leaves it empty for version-1
    ''' rows and for rows with nothing after the nota.
    ''' </summary>
    Private m_messaggio As String = ""

    ''' <summary>
    ''' This is the largest absolute non-lire amount load accepts. Times 1,000,000 it gives
    ''' 9223372036853775000, still below Long.MaxValue, so the scaled value fits the Long fields.
    ''' </summary>
    Public Const MAX_VALUE_EURO As Double = 9223372036853.775
    ''' <summary>
    ''' This is the largest absolute whole-lire amount load accepts, checked separately for each of
    ''' the three amounts.
    ''' </summary>
    Public Const MAX_VALUE_LIRA As Long = 17858938573800797

    Public Property valuta() As Date
        Get
            Return Me.m_valuta
        End Get
        Set(ByVal Value As Date)
            Me.m_valuta = Value
        End Set
    End Property

    Public Property saldi() As Long
        Get
            Return Me.m_saldi
        End Get
        Set(ByVal Value As Long)
            Me.m_saldi = Value
        End Set
    End Property

    Public ReadOnly Property giorni() As Integer
        Get
            Return Me.m_giorni
        End Get
    End Property

    Public ReadOnly Property debitori() As Long
        Get
            Return Me.m_debitori
        End Get
    End Property

    Public ReadOnly Property creditori() As Long
        Get
            Return Me.m_creditori
        End Get
    End Property

    Public Property rettifica_banca() As Long
        Get
            Return Me.m_rettifica_banca
        End Get
        Set(ByVal Value As Long)
            Me.m_rettifica_banca = Value
        End Set
    End Property

    Public Property rettifica_ricalcolo() As Long
        Get
            Return Me.m_rettifica_ricalcolo
        End Get
        Set(ByVal Value As Long)
            Me.m_rettifica_ricalcolo = Value
        End Set
    End Property

    Public Property nota() As String
        Get
            Return Me.m_nota
        End Get
        Set(ByVal Value As String)
            Me.m_nota = Value
        End Set
    End Property

    Public Property messaggio() As String
        Get
            Return Me.m_messaggio
        End Get
        Set(ByVal Value As String)
            Me.m_messaggio = Value
        End Set
    End Property

    Public ReadOnly Property HasMessaggio() As Boolean
        Get
            Return Not String.IsNullOrEmpty(Me.m_messaggio)
        End Get
    End Property


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies every field, including the computed and message ones, so the clone can be edited or
    ''' converted in place without affecting this row.
    ''' </summary>
    Public Function Clone() As riga_scalare
        Dim riga_clone As riga_scalare
        riga_clone = New riga_scalare()
        riga_clone.m_valuta = Me.m_valuta
        riga_clone.m_saldi = Me.m_saldi
        riga_clone.m_giorni = Me.m_giorni
        riga_clone.m_debitori = Me.m_debitori
        riga_clone.m_creditori = Me.m_creditori
        riga_clone.m_rettifica_banca = Me.m_rettifica_banca
        riga_clone.m_rettifica_ricalcolo = Me.m_rettifica_ricalcolo
        riga_clone.m_nota = Me.m_nota
        riga_clone.m_messaggio = Me.m_messaggio
        Clone = riga_clone
        Exit Function
    End Function

    ''' <summary>
    ''' Besides SetAllData, this is the only way to write the three computed columns. It touches
    ''' none of the editable fields.
    ''' </summary>
    Public Sub SetNonEditableData(ByVal lgiorni As Integer, ByVal ldebitori As Long, ByVal lcreditori As Long)
        Me.m_giorni = lgiorni
        Me.m_debitori = ldebitori
        Me.m_creditori = lcreditori
    End Sub

    ''' <summary>
    ''' Overwrites only the editable columns; giorni, debitori, creditori and messaggio keep their
    ''' current values.
    ''' </summary>
    Public Sub SetEditableData(ByVal lvaluta As Date, ByVal lsaldi As Long, ByVal lrettifica_banca As Long, ByVal lrettifica_ricalcolo As Long, ByVal lnota As String)
        Me.m_valuta = lvaluta
        Me.m_saldi = lsaldi
        Me.m_rettifica_banca = lrettifica_banca
        Me.m_rettifica_ricalcolo = lrettifica_ricalcolo
        Me.m_nota = lnota
    End Sub

    ''' <summary>
    ''' Same as the overload above, except that both rettifiche are forced to 0.
    ''' </summary>
    Public Sub SetEditableData(ByVal lvaluta As Date, ByVal lsaldi As Long, ByVal lnota As String)
        Me.m_valuta = lvaluta
        Me.m_saldi = lsaldi
        Me.m_rettifica_banca = 0  ' per default le valute non hanno rettifica banca
        Me.m_rettifica_ricalcolo = 0  ' per default le valute non hanno rettifica ricalcolo
        Me.m_nota = lnota
    End Sub

    Public Sub SetEditableNotaOnly(ByVal lnota As String)
        Me.m_nota = lnota
    End Sub

    Public Sub SetEditableRettificheOnly(ByVal lrettifica_banca As Long, ByVal lrettifica_ricalcolo As Long)
        Me.m_rettifica_banca = lrettifica_banca
        Me.m_rettifica_ricalcolo = lrettifica_ricalcolo
    End Sub

    ''' <summary>
    ''' Overwrites all nine fields at once. Apart from load and the messaggio property, it is the
    ''' only member that writes messaggio.
    ''' </summary>
    Public Sub SetAllData(ByVal lvaluta As Date, ByVal lsaldi As Long, ByVal lgiorni As Integer, ByVal ldebitori As Long, ByVal lcreditori As Long, ByVal lrettifica_banca As Long, ByVal lrettifica_ricalcolo As Long, ByVal lnota As String, ByVal lmessaggio As String)
        Me.m_valuta = lvaluta
        Me.m_saldi = lsaldi
        Me.m_giorni = lgiorni
        Me.m_debitori = ldebitori
        Me.m_creditori = lcreditori
        Me.m_rettifica_banca = lrettifica_banca
        Me.m_rettifica_ricalcolo = lrettifica_ricalcolo
        Me.m_nota = lnota
        Me.m_messaggio = lmessaggio
    End Sub

    'metodo di importazione dei dati
    'output: true se tutti i miei dati sono validi, false altrimenti
    Public Function load(ByVal InputData As Object, ByVal numeric As Boolean, ByVal versione As TIPO_VERSIONE_FILE, ByVal l_tipo_valuta As Byte, ByRef err_msg As String, Optional ByRef row_index As Long = 0) As Boolean
        ' Parses one tab-separated line in this order: valuta, saldi, rettifica banca, rettifica
        ' ricalcolo, nota, and, for versione_2 or later, messaggio. Each field is stored into this
        ' row as soon as it is parsed, so after a failure the fields read before the bad one
        ' already hold their new values. Numbers are parsed with STILE_CULTURA. On failure it
        ' returns False, and err_msg names the row and the reason.
        Dim InputLine As String
        Dim idx_1 As Integer

        Try
            'prelevo la riga in ingresso
            If TypeOf (InputData) Is System.IO.StreamReader Then
                ' Reading from a stream advances row_index first, so messages quote the 1-based
                ' file row. With a string input, row_index is reported as passed in.
                InputLine = DirectCast(InputData, System.IO.StreamReader).ReadLine
                row_index += 1 'incremento il numero di riga in formato file
            Else
                ' Any other input is converted implicitly to a string.
                InputLine = InputData
            End If
            'controllo se il file è finito
            If InputLine = Nothing Then
                ' VB string equality treats Nothing and "" as equal, so both end of stream and a
                ' blank line end up here.
                err_msg = vbTab + "Riga " + row_index.ToString + ", riga scalare vuota"
                Return False
            End If
            ' This is the prefix for every parse failure below; each failure appends its own
            ' reason to it.
            err_msg = vbTab + "Riga " + row_index.ToString + ", scalare: " + InputLine + vbCrLf + vbTab + "errore: "
            'carico i miei dati
            'data valuta
            idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
            ' InStr is 1-based: 0 means there is no tab at all, and 1 means the line starts with a
            ' tab. Either way the date field is missing or empty.
            If idx_1 <= 1 Then
                err_msg += "data valuta non trovata"
                Return False
            End If
            ' CalcolaData writes the parsed date straight into m_valuta.
            If Not funzioni_generali.CalcolaData(Left(InputLine, idx_1 - 1), Me.m_valuta, -1) Then
                err_msg += "data valuta non valida"
                Return False
            End If
            ' Drops the date and its tab. Each amount below follows the same find, parse and cut
            ' pattern, so even the last amount must be followed by a tab.
            InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))

            'saldi
            idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
            If idx_1 <= 1 Then
                err_msg += "valore saldi non trovato"
                Return False
            End If
            ' Lire amounts must be whole numbers. No decimal point is allowed, only a leading
            ' sign, surrounding white space and thousands separators.
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Int64.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, Me.m_saldi) OrElse _
                              Math.Abs(Me.m_saldi) > MAX_VALUE_LIRA Then
                    err_msg += "valore saldi non valido"
                    Return False
                End If
            Else
                Dim t_saldi As Double
                ' Non-lire amounts accept decimals and are range-checked against MAX_VALUE_EURO
                ' before scaling, which keeps the scaled value within the Long range.
                If Not Double.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, t_saldi) OrElse _
                              Math.Abs(t_saldi) > MAX_VALUE_EURO Then
                    err_msg += "valore saldi non valido"
                    Return False
                End If
                ' The Double product is narrowed to Long with rounding to nearest. For example, a
                ' parsed 12.3456789 gives 12345678.9, which is stored as 12345679.
                Me.m_saldi = t_saldi * CLng(1000000)
            End If
            InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))

            'rettifica banca
            idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
            If idx_1 <= 1 Then
                err_msg += "valore rettifica banca non trovato"
                Return False
            End If
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Int64.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, Me.m_rettifica_banca) OrElse _
                              Math.Abs(Me.m_rettifica_banca) > MAX_VALUE_LIRA Then
                    err_msg += "valore rettifica banca non valido"
                    Return False
                End If
            Else
                Dim t_rettifica_banca As Double
                If Not Double.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, t_rettifica_banca) OrElse _
                              Math.Abs(t_rettifica_banca) > MAX_VALUE_EURO Then
                    err_msg += "valore rettifica banca non valido"
                    Return False
                End If
                Me.m_rettifica_banca = t_rettifica_banca * CLng(1000000)
            End If
            InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))

            'rettifica ricalcolo
            idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
            If idx_1 <= 1 Then
                err_msg += "valore rettifica ricalcolo non trovato"
                Return False
            End If
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Int64.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, Me.m_rettifica_ricalcolo) OrElse _
                              Math.Abs(Me.m_rettifica_ricalcolo) > MAX_VALUE_LIRA Then
                    err_msg += "valore rettifica ricalcolo non valido"
                    Return False
                End If
            Else
                Dim t_rettifica_ricalcolo As Double
                If Not Double.TryParse(Left(InputLine, idx_1 - 1), NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowLeadingWhite Or _
                                   NumberStyles.AllowTrailingWhite Or NumberStyles.AllowThousands, STILE_CULTURA, t_rettifica_ricalcolo) OrElse _
                              Math.Abs(t_rettifica_ricalcolo) > MAX_VALUE_EURO Then
                    err_msg += "valore rettifica ricalcolo non valido"
                    Return False
                End If
                Me.m_rettifica_ricalcolo = t_rettifica_ricalcolo * CLng(1000000)
            End If
            'se versione minore della 2 nessun messaggio
            If versione < TIPO_VERSIONE_FILE.versione_2 Then
                ' A version-1 row ends at the nota: the text up to the next tab, or to the end of
                ' the line if there is none. Anything after that is ignored.
                InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))
                idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
                If idx_1 < 1 Then
                    idx_1 = Len(InputLine) + 1
                End If
                Me.m_nota = Left(InputLine, idx_1 - 1)
                Me.m_messaggio = "" 'i messaggi nella versione 1 non erano supportati
                Return True
            End If

            'nota
            InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))
            idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
            ' With no further tab, the whole rest becomes the nota; the rest is empty when the
            ' line ended right after the rettifica ricalcolo tab.
            If idx_1 = 0 Then
                Me.m_nota = InputLine
                Me.m_messaggio = "" 'non c'è messaggio
            Else
                Me.m_nota = Left(InputLine, idx_1 - 1)
                'messaggio
                InputLine = Trim(Right(InputLine, Len(InputLine) - idx_1))
                idx_1 = InStr(1, InputLine, vbTab, CompareMethod.Text)
                ' The message runs to the next tab or, if there is none, to the end of the line;
                ' extra columns are ignored.
                If idx_1 < 1 Then
                    idx_1 = Len(InputLine) + 1
                End If
                Me.m_messaggio = Left(InputLine, idx_1 - 1)
            End If
        Catch ex As Exception
            ' This replaces, rather than extends, the prefix built above, so a runtime failure
            ' does not show the offending line.
            err_msg = vbTab + "Riga " + row_index.ToString + ", errore di runtime nel caricamento di riga scalare"
            Return False
        End Try

        Return True
    End Function


    'metodo di esportazione dei dati
    'output: true se tutti i miei dati perfettamente salvati, false altrimenti
    Public Function Save(ByVal fileWriter As System.IO.StreamWriter, ByVal l_tipo_valuta As Byte) As Boolean
        ' Writes one tab-separated line in the column order load reads for versione_2 and later:
        ' date, the three amounts, nota and messaggio. Any exception makes it return False and is
        ' not rethrown.
        Dim output_line As String
        Try
            ' The date is formatted with DTFI's short date pattern.
            output_line = Me.m_valuta.ToString(DTFI.ShortDatePattern)
            If l_tipo_valuta = VALUTA_LIRE Then
                ' Lire amounts are written with no decimals, a leading digit, a minus sign rather
                ' than parentheses, and grouped digits.
                output_line += vbTab + FormatNumber(Me.m_saldi, 0, TriState.True, TriState.False, TriState.True)
                output_line += vbTab + FormatNumber(Me.m_rettifica_banca, 0, TriState.True, TriState.False, TriState.True)
                output_line += vbTab + FormatNumber(Me.m_rettifica_ricalcolo, 0, TriState.True, TriState.False, TriState.True)
            Else
                ' Other currencies pass the scaled Long through Scala_arrotonda_EURO and write it
                ' with two decimals, using the same grouping and sign rules.
                output_line += vbTab + FormatNumber(funzioni_generali.Scala_arrotonda_EURO(Me.m_saldi), 2, TriState.True, TriState.False, TriState.True)
                output_line += vbTab + FormatNumber(funzioni_generali.Scala_arrotonda_EURO(Me.m_rettifica_banca), 2, TriState.True, TriState.False, TriState.True)
                output_line += vbTab + FormatNumber(funzioni_generali.Scala_arrotonda_EURO(Me.m_rettifica_ricalcolo), 2, TriState.True, TriState.False, TriState.True)
            End If
            ' nota and messaggio are written even when empty, so they keep their column positions.
            output_line += vbTab + Me.m_nota
            output_line += vbTab + Me.m_messaggio
            fileWriter.WriteLine(output_line)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Multiplying a Long field by these Double factors produces a Double, which VB narrows back to
    ''' Long with rounding. For example, 1000 × 516.4568990894865 = 516456.899..., which is stored
    ''' as 516457.
    ''' </summary>
    Private Const TASSO_CONVERSIONE_LIRA2EURO As Double = 516.4568990894865
    Private Const TASSO_CONVERSIONE_EURO2LIRA As Double = 0.00193627


    ''' <summary>
    ''' Rescales the three amounts of every row in place; an empty list does nothing. If a product
    ''' is too large, an OverflowException stops the loop, and the earlier rows stay converted.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByVal lista_scalare As List(Of riga_scalare))
        Dim i As Integer
        For i = 0 To lista_scalare.Count - 1
            lista_scalare(i).m_saldi *= TASSO_CONVERSIONE_LIRA2EURO
            lista_scalare(i).m_rettifica_banca *= TASSO_CONVERSIONE_LIRA2EURO
            lista_scalare(i).m_rettifica_ricalcolo *= TASSO_CONVERSIONE_LIRA2EURO
        Next
    End Sub

    Public Shared Sub Converti_Lira2Euro(ByVal riga_scalare As riga_scalare)
        riga_scalare.m_saldi *= TASSO_CONVERSIONE_LIRA2EURO
        riga_scalare.m_rettifica_banca *= TASSO_CONVERSIONE_LIRA2EURO
        riga_scalare.m_rettifica_ricalcolo *= TASSO_CONVERSIONE_LIRA2EURO
    End Sub

    ''' <summary>
    ''' Single-value overload for amounts kept outside a row; the caller's variable is updated
    ''' through ByRef.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByRef valore As Long)
        valore *= TASSO_CONVERSIONE_LIRA2EURO
    End Sub

    ''' <summary>
    ''' Converts in the reverse direction with the same in-place rescaling and rounding. For
    ''' example, 516457 becomes 1000, since 516457 × 0.00193627 is about 1000.0002.
    ''' </summary>
    Public Shared Sub Converti_Euro2Lira(ByVal lista_scalare As List(Of riga_scalare))
        Dim i As Integer
        For i = 0 To lista_scalare.Count - 1
            lista_scalare(i).m_saldi *= TASSO_CONVERSIONE_EURO2LIRA
            lista_scalare(i).m_rettifica_banca *= TASSO_CONVERSIONE_EURO2LIRA
            lista_scalare(i).m_rettifica_ricalcolo *= TASSO_CONVERSIONE_EURO2LIRA
        Next
    End Sub

    Public Shared Sub Converti_Euro2Lira(ByVal riga_scalare As riga_scalare)
        riga_scalare.m_saldi *= TASSO_CONVERSIONE_EURO2LIRA
        riga_scalare.m_rettifica_banca *= TASSO_CONVERSIONE_EURO2LIRA
        riga_scalare.m_rettifica_ricalcolo *= TASSO_CONVERSIONE_EURO2LIRA
    End Sub

    Public Shared Sub Converti_Euro2Lira(ByRef valore As Long)
        valore *= TASSO_CONVERSIONE_EURO2LIRA
    End Sub

End Class
