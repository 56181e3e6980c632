' Holds one dated condition row (start date, rate kept as a fraction, limit, type of charge, note
' and message) and converts it to and from tab-separated text lines. load parses a line taken from
' a StreamReader or a string, and Save writes the same column order back, so the two must change
' together. load_in_sequenza parses a shorter layout in which the caller supplies the type. All
' three agree on shared conventions: the rate is read as a percentage and stored divided by 100,
' Int64.MaxValue in the limit means no limit and is written as a "nessun limite" keyword, and the
' parsers keep lire limits as whole numbers but store euro limits multiplied by 1,000,000. Shared
' helpers map the type enumeration to descriptions and operation types and back, and the
' Converti_* methods rescale limits in place.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Globalization

Public Class riga_condizioni_competenza
    Protected m_decorrenza As DateTime
    Protected m_parametro As Double = 0.0#
    ''' <summary>
    ''' Int64.MaxValue is the no-limit sentinel: Save writes it as a keyword and the Converti_*
    ''' methods leave it untouched.
    ''' </summary>
    Protected m_limite As Long = System.Int64.MaxValue
    Protected m_tipo As tipo_competenza = tipo_competenza.tasso_debito
    Protected m_nota As String = ""
    Protected m_messaggio As String = ""
    ''' <summary>
    ''' Multipliers applied to the limit by the Converti_* methods.
    ''' </summary>
    Protected Const TASSO_CONVERSIONE_LIRA2EURO As Double = 516.4568990894865#
    Protected Const TASSO_CONVERSIONE_EURO2LIRA As Double = 0.00193627#
    ''' <summary>
    ''' Valore massimo consentito in EURO
    ''' </summary>
    ''' <remarks>9.223372036853775e+12 euro</remarks>

    Public Const MAX_VALUE_EURO As Double = 9.223372036853775E+12
    ''' <summary>
    ''' Valore massimo consentito in LIRE
    ''' </summary>
    ''' <remarks>17858938573800797 lire</remarks>

    Public Const MAX_VALUE_LIRA As Long = 17858938573800797L ' oltre 9000 miliardi di euro

    Public Property decorrenza() As DateTime
        Get
            Return m_decorrenza
        End Get
        Set(ByVal newValue As DateTime)
            m_decorrenza = newValue
        End Set
    End Property

    ''' <summary>
    ''' Tasso o aliquota competenze.
    ''' </summary>
    ''' <value>
    ''' Valore del tasso rappresentato come frazione aritmetica unitaria; 
    ''' non viene eseguito nessun controllo sull'intervallo di validità. 
    ''' </value>
    ''' <remarks>
    ''' Notare che parametro viene viene espresso in numeri decimali precedentemente 
    ''' divisi per cento; ovvero, un tasso del 5,5835% sarà rappresentato con il valore 
    ''' 0.055835.
    ''' Questa convenzione, più attinente al linguaggio matematico rispetto a quello 
    ''' bancario, puo' causare confusione in caso di accesso diretto alla property 
    ''' senza l'appoggio del metodo load.
    ''' </remarks>

    Public Property parametro() As Double
        Get
            Return m_parametro
        End Get
        Set(ByVal newValue As Double)
            m_parametro = newValue
        End Set
    End Property

    ''' <summary>
    ''' Holds a whole number of lire, or an euro amount times 1,000,000 when load parsed it;
    ''' Int64.MaxValue means no limit.
    ''' </summary>
    Public Property limite() As Long
        Get
            Return m_limite
        End Get
        Set(ByVal newValue As Long)
            m_limite = newValue
        End Set
    End Property

    Public Property tipo() As tipo_competenza
        Get
            Return m_tipo
        End Get
        Set(ByVal newValue As tipo_competenza)
            m_tipo = newValue
        End Set
    End Property

    Public Property nota() As String
        Get
            Return m_nota
        End Get
        Set(ByVal newValue As String)
            m_nota = newValue
        End Set
    End Property

    Public Property messaggio() As String
        Get
            Return m_messaggio
        End Get
        Set(ByVal newValue As String)
            m_messaggio = newValue
        End Set
    End Property

    ''' <summary>
    ''' True only when the message is neither Nothing nor empty.
    ''' </summary>
    Public ReadOnly Property HasMessaggio() As Boolean
        Get
            Return Not String.IsNullOrEmpty(m_messaggio)
        End Get
    End Property

    ''' <summary>
    ''' Assegna valori "di default" ai campi della classe.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds a separate instance field by field, so a later SetAllData or load on either object
    ''' leaves the other unchanged.
    ''' </summary>
    Public Function Clone() As riga_condizioni_competenza
        Dim new_cpy As New riga_condizioni_competenza

        new_cpy.m_decorrenza = Me.m_decorrenza
        new_cpy.m_parametro = Me.m_parametro
        new_cpy.m_limite = Me.m_limite
        new_cpy.m_tipo = Me.m_tipo
        new_cpy.m_nota = Me.m_nota
        new_cpy.m_messaggio = Me.m_messaggio

        Clone = new_cpy
    End Function

    ''' <summary>
    ''' Assigns every field with no range or sentinel checks, unlike load, which validates each
    ''' column.
    ''' </summary>
    Public Sub SetAllData(ByVal l_decorrenza As Date, _
                                          ByVal l_parametro As Double, _
                                          ByVal l_limite As Long, _
                                          ByVal l_tipo As tipo_competenza, _
                                          ByVal l_nota As String, _
                                          ByVal l_messaggio As String)


        m_decorrenza = l_decorrenza
        m_parametro = l_parametro
        m_limite = l_limite
        m_tipo = l_tipo
        m_nota = l_nota
        m_messaggio = l_messaggio
    End Sub

    ''' <summary>
    ''' Converte un elenco di trattamenti fiscali calcolati in Lire in un elenco di 
    ''' trattamenti fiscali in Euro
    ''' </summary>
    ''' <param name="lista_costi">L'elenco di trattamenti fiscali</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Lavora per side-'effect' sull'elenco passato, 
    ''' modificando la variabile di limite contenuta; esegue quindi la 
    ''' conversione 1936.27 Lire = 1 Euro.
    ''' </remarks>
    Public Shared Sub Converti_Lira2Euro(ByVal lista_costi As List(Of riga_condizioni_competenza))
        Dim indice As Integer

        ' An empty list does nothing; each element is changed in place, so the caller's objects
        ' see the new limit.
        For indice = 0 To lista_costi.Count - 1
            ' Only the no-limit sentinel is skipped. Any other value is multiplied and rounded by
            ' CLng, which rounds halves to even and throws OverflowException when the product
            ' leaves the Long range.
            If (lista_costi.Item(indice).m_limite < System.Int64.MaxValue) Then
                lista_costi.Item(indice).m_limite = CLng(lista_costi.Item(indice).m_limite * TASSO_CONVERSIONE_LIRA2EURO)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converte un trattamento fiscale calcolato in Lire in uno in Euro
    ''' </summary>
    ''' <param name="riga_costo">Il trattamento fiscale da convertire.</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Lavora per side-'effect' sulla riga di trattamento 
    ''' fiscale passata, modificando la variabile di limite contenuta; 
    ''' esegue quindi la conversione 1936.27 Lire = 1 Euro.
    ''' </remarks>
    Public Shared Sub Converti_Lira2Euro(ByVal riga_costo As riga_condizioni_competenza)

        ' Same rule as the list overload, applied to a single row.
        If (riga_costo.m_limite < System.Int64.MaxValue) Then
            riga_costo.m_limite = CLng(riga_costo.m_limite * TASSO_CONVERSIONE_LIRA2EURO)
        End If
    End Sub

    ''' <summary>
    ''' Converte una variabile tipo lira in variabile tipo euro 
    ''' </summary>
    ''' <param name="valore">Valore da convertire</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Semplice chiamata interna della funzione di 
    ''' conversione; al momento, 1 Euro = 1936.27 Lire.
    ''' </remarks>
    Public Shared Sub Converti_Lira2Euro(ByRef valore As Long)
        ' Works on the caller's variable through ByRef, leaving Int64.MaxValue as it is.
        If (valore < System.Int64.MaxValue) Then
            valore = CLng(valore * TASSO_CONVERSIONE_LIRA2EURO)
        End If
    End Sub

    ''' <summary>
    ''' Converte un elenco di trattamenti fiscali calcolati in Euro in un elenco di 
    ''' trattamenti fiscali in Lire
    ''' </summary>
    ''' <param name="lista_costi">L'elenco di trattamenti fiscali</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Lavora per side-'effect' sull'elenco passato, 
    ''' modificando la variabile di limite contenuta; esegue quindi la 
    ''' conversione 1936.27 Lire = 1 Euro.
    ''' </remarks>
    Public Shared Sub Converti_Euro2Lira(ByVal lista_costi As List(Of riga_condizioni_competenza))
        Dim indice As Integer

        ' Mirror of Converti_Lira2Euro for lists, using the other multiplier and the same sentinel
        ' skip.
        For indice = 0 To lista_costi.Count - 1
            If (lista_costi.Item(indice).m_limite < System.Int64.MaxValue) Then
                lista_costi.Item(indice).m_limite = CLng(lista_costi.Item(indice).m_limite * TASSO_CONVERSIONE_EURO2LIRA)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converte un trattamento fiscale calcolato in Euro in uno in Lire
    ''' </summary>
    ''' <param name="riga_costo">Il trattamento fiscale da convertire.</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Lavora per side-'effect' sulla riga di trattamento 
    ''' fiscale passata, modificando la variabile di limite contenuta; 
    ''' esegue quindi la conversione 1936.27 Lire = 1 Euro.
    ''' </remarks>
    Public Shared Sub Converti_Euro2Lira(ByVal riga_costo As riga_condizioni_competenza)
        ' Single-row version of the Euro-to-Lira scaling; the sentinel stays untouched.
        If (riga_costo.m_limite < System.Int64.MaxValue) Then
            riga_costo.m_limite = CLng(riga_costo.m_limite * TASSO_CONVERSIONE_EURO2LIRA)
        End If
    End Sub

    ''' <summary>
    ''' Converte una variabile tipo euro in variabile tipo lira
    ''' </summary>
    ''' <param name="valore">Valore da convertire</param>
    ''' <remarks>
    ''' Esegue controlli di overflow. Semplice chiamata interna della funzione di 
    ''' conversione; al momento, 1 Euro = 1936.27 Lire.
    ''' </remarks>
    Public Shared Sub Converti_Euro2Lira(ByRef valore As Long)
        ' ByRef scaling of a bare value, leaving Int64.MaxValue as it is.
        If (valore < System.Int64.MaxValue) Then
            valore = CLng(valore * TASSO_CONVERSIONE_EURO2LIRA)
        End If
    End Sub

    ''' <summary>
    ''' Costruisce la tabella possibile di enumerazioni con il proprio 
    ''' valore numerico e stringa.
    ''' </summary>
    Public Shared Function elenco_tipo_competenze() As Array
        Dim indice As Integer
        ' Enum.GetValues returns the members in ascending value order, so position i of the result
        ' describes the i-th value of that list.
        Dim elenco_originale As Array = [Enum].GetValues(GetType(tipo_competenza))
        Dim elenco_valori_stringa As Array = Array.CreateInstance(GetType(String), elenco_originale.GetUpperBound(0) + 1)

        For indice = elenco_originale.GetLowerBound(0) To elenco_originale.GetUpperBound(0)
            ' If the enumeration gains a member that competenza2stringa does not handle, building
            ' this table throws NotSupportedException.
            elenco_valori_stringa.SetValue(competenza2stringa(CType(elenco_originale.GetValue(indice), tipo_competenza)), indice)
        Next
        Return elenco_valori_stringa
    End Function

    ''' <summary>
    ''' These descriptions are also accepted as input by tipo_competenza_TryParse, so changing the
    ''' text changes what files can be read.
    ''' </summary>
    Public Shared Function competenza2stringa(ByVal descrizione_competenza As tipo_competenza) As String
        Select Case descrizione_competenza
            Case tipo_competenza.tasso_credito
                Return "Interessi creditori (netti)"
            Case tipo_competenza.tasso_debito
                Return "Interessi debitori"
            Case tipo_competenza.CMS
                Return "Commissione massimo scoperto"
            Case Else
                Throw New System.NotSupportedException("riga_competenza.competenza2stringa(): Unknown competenza type.")
        End Select
    End Function

    ''' <summary>
    ''' Values outside the three handled cases throw NotSupportedException instead of returning a
    ''' default.
    ''' </summary>
    Public Shared Function competenza2tipo_operazione(ByVal descrizione_competenza As tipo_competenza) As tipo_operazione
        Select Case descrizione_competenza
            Case tipo_competenza.tasso_credito
                Return tipo_operazione.accredito_competenze
            Case tipo_competenza.tasso_debito
                Return tipo_operazione.addebito_competenze
            Case tipo_competenza.CMS
                Return tipo_operazione.CMS
            Case Else
                Throw New System.NotSupportedException("riga_competenza.competenza2tipo_operazione(): Unknown competenza type.")
        End Select
    End Function

    ''' <summary>
    ''' Conversione da stringa a tipo enumerazione di tipi di 
    ''' competenze.
    ''' </summary>
    ''' <param name="instr">La stringa tescale da convertire.</param>
    ''' <param name="descrizione">L'enumerazione corrispondente
    ''' alla tipologia caricata.</param>
    ''' <remarks>
    ''' E' possibile specificare la tipologia sia come stringa discorsiva 
    ''' sia come numero d'ordine (necessario per il legame con il nome
    ''' delle colonne di database).
    ''' </remarks>
    Public Shared Function tipo_competenza_TryParse(ByVal instr As String, ByRef descrizione As tipo_competenza) As Boolean
        Dim indice As Integer
        Dim elenco As Array = [Enum].GetValues(GetType(tipo_competenza))

        ' A numeric string is treated as an ordinal. It is accepted only inside the bounds of the
        ' values array and is then cast straight to the enum, so "1" becomes the enum value 1. An
        ' integer out of range returns False without trying the text forms.
        If Integer.TryParse(instr, indice) Then
            If indice >= elenco.GetLowerBound(0) AndAlso indice <= elenco.GetUpperBound(0) Then
                descrizione = CType(indice, tipo_competenza)
                Return True
            End If
            Return False
        End If

        ' The counter tracks the position in the values list, and that position is what gets cast
        ' back to the enum on a match.
        indice = 0
        For Each elem In elenco
            ' The match ignores case and accepts either the enum member name or its description,
            ' so "cms" and "Commissione massimo scoperto" both succeed.
            If String.Compare(elem.ToString, instr, True) = 0 OrElse
                String.Compare(competenza2stringa(CType(elem, tipo_competenza)), instr, True) = 0 Then
                descrizione = CType(indice, tipo_competenza)
                Return True
            End If
            indice += 1
        Next

        Return False
    End Function

    Public Function load(ByVal InputData As Object, _
                  ByVal numeric As Boolean, _
                  ByVal versione As TIPO_VERSIONE_FILE, _
                  ByVal l_tipo_valuta As Byte, _
                  ByRef err_msg As String, _
                  Optional ByRef row_index As Long = 0, _
                  Optional ByVal IsFido As Boolean = False) As Boolean
        Dim indice As Integer
        Dim str_riga As String
        Dim valore_double As Double

        Try
            ' Reading from a StreamReader consumes one line and advances row_index. A plain string
            ' is used as it is and leaves row_index unchanged.
            If (TypeOf InputData Is StreamReader) Then
                str_riga = CType(InputData, StreamReader).ReadLine
                row_index += 1
            Else
                str_riga = CStr(InputData)
            End If

            ' VB string comparison with Nothing is also true for "", so both end of stream and an
            ' empty line are rejected here.
            If str_riga = Nothing Then
                err_msg = vbTab & "Riga " & row_index.ToString & ", riga condizioni competenza vuota"
                Return False
            End If

            ' The prefix is set before any parsing so that each failure below only appends its
            ' reason. On success err_msg still holds this prefix, so callers must rely on the
            ' Boolean result.
            err_msg = vbTab & "Riga " & row_index.ToString & ", condizioni competenza: " & str_riga & vbCrLf & vbTab & "errore: "

            ' InStr is 1-based. A result of 0 means no tab was found and 1 means an empty first
            ' field, and both count as missing.
            indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
            If indice <= 1 Then
                err_msg = err_msg & "data decorrenza non trovata"
                Return False
            End If

            ' Fields are assigned as parsing proceeds, so a False return can leave earlier fields
            ' already overwritten.
            If Not CalcolaData(Left(str_riga, indice - 1), m_decorrenza, -1) Then
                err_msg = err_msg & "data decorrenza non valida"
                Return False
            End If

            If Not IsFido Then
                ' Right drops the parsed field together with its tab, and Trim removes surrounding
                ' spaces before the next search.
                str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

                indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
                If indice <= 1 Then
                    err_msg &= "valore parametro (tasso/aliquota) non trovato"
                    Return False
                End If

                ' The rate may have a sign, a decimal point and surrounding spaces, but no
                ' thousands separators, and it is read in the STILE_CULTURA format.
                If Not Double.TryParse(Left(str_riga, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, STILE_CULTURA, m_parametro) Then
                    err_msg &= "valore parametro (tasso/aliquota) non valido"
                    Return False
                End If

                ' The range check runs on the percentage before scaling. For example, 5.5835
                ' passes and becomes 0.055835, while -1 or 150 is rejected.
                If ((m_parametro < 0.0#) Or (m_parametro > 100.0#)) Then
                    err_msg &= "valore parametro (tasso/aliquota) fuori dai limiti consentiti"
                    Return False
                End If

                m_parametro = m_parametro / 100.0#
            Else
                ' Fido rows have no rate column, so the rate is forced to zero.
                m_parametro = 0.0#
            End If

            ' For fido rows indice still points at the date tab, so this skips the date. Otherwise
            ' it skips the rate.
            str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

            indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
            If indice <= 1 Then
                err_msg &= "valore limite (fido) non trovato"
                Return False
            End If

            ' In numeric mode the no-limit column may be the text of Int64.MaxValue,
            ' "nessun_limite" or "nessun limite", compared without regard to case.
            If numeric AndAlso (String.Compare(Left(str_riga, indice - 1).Trim, Int64.MaxValue.ToString, True) = 0 OrElse _
                     String.Compare(Left(str_riga, indice - 1).Trim, "nessun_limite", True) = 0 OrElse _
                     String.Compare(Left(str_riga, indice - 1).Trim, Replace("nessun_limite", "_", " "), True) = 0) Then
                m_limite = Int64.MaxValue
            Else
                ' Without numeric mode only "Nessun limite" (any case) means no limit.
                If (Not numeric) AndAlso (String.Compare(Left(str_riga, indice - 1).Trim, "Nessun limite", True) = 0) Then
                    m_limite = Int64.MaxValue
                Else
                    If l_tipo_valuta = VALUTA_LIRE Then
                        ' Lire limits accept thousands separators but no decimals. A value above
                        ' MAX_VALUE_LIRA is turned into the no-limit sentinel instead of failing.
                        If (Not Long.TryParse(Left(str_riga, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, m_limite)) Then
                            err_msg &= "valore limite (fido) non valido"
                            Return False
                        End If
                        If (m_limite > MAX_VALUE_LIRA) Then
                            m_limite = System.Int64.MaxValue
                        End If
                    Else
                        ' Euro limits allow decimals and are stored in millionths. For example,
                        ' 1500.25 becomes 1500250000, and anything above MAX_VALUE_EURO becomes
                        ' the no-limit sentinel.
                        If (Not Double.TryParse(Left(str_riga, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, valore_double)) Then
                            err_msg &= "valore limite (fido) non valido"
                            Return False
                        End If

                        If valore_double > MAX_VALUE_EURO Then
                            m_limite = System.Int64.MaxValue
                        Else
                            m_limite = CLng(1000000 * valore_double)
                        End If
                    End If
                End If
            End If

            ' Runs after every branch, so a negative entry in either currency is rejected while
            ' the sentinel passes.
            If m_limite < 0 Then
                err_msg &= "Valore negativo del limite (fido) non ammesso"
                Return False
            End If

            If Not IsFido Then
                str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

                indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
                If indice <= 1 Then
                    err_msg &= "tipo competenza non trovato"
                    Return False
                End If

                ' The type column accepts an ordinal, the enum name or the description, as handled
                ' by tipo_competenza_TryParse.
                If Not tipo_competenza_TryParse(Left(str_riga, indice - 1), m_tipo) Then
                    err_msg &= "tipo competenza non valido"
                    Return False
                End If
            Else
                ' Fido rows carry no type column and are marked with -1 cast to the enum instead
                ' of a parsed type.
                m_tipo = CType(-1, tipo_competenza)
            End If

            ' Version 2 and later files carry a note and then a message. If no tab follows the
            ' note, the rest of the line is the note and the message is cleared.
            If versione >= TIPO_VERSIONE_FILE.VERSIONE_2 Then
                str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

                indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
                If indice = 0 Then
                    m_nota = str_riga
                    m_messaggio = ""
                Else
                    m_nota = Left(str_riga, indice - 1)

                    str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

                    indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
                    ' With no trailing tab the message runs to the end of the line.
                    If indice < 1 Then
                        indice = Len(str_riga) + 1
                    End If

                    m_messaggio = Left(str_riga, indice - 1)
                End If
            Else
                ' Older files carry only a note, so the message is always cleared.
                str_riga = Trim(Right(str_riga, Len(str_riga) - indice))

                indice = InStr(1, str_riga, vbTab, CompareMethod.Text)
                If indice < 1 Then
                    indice = Len(str_riga) + 1
                End If

                m_nota = Left(str_riga, indice - 1)
                m_messaggio = ""
            End If
        Catch err As Exception
            ' Any runtime exception replaces the accumulated prefix with a generic message that
            ' names only the row.
            err_msg = vbTab & "Riga " & row_index.ToString & ", errore di runtime nel caricamento di riga condizioni competenza"
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes the columns in the order load reads them. For fido rows the rate and type are
    ''' omitted, matching load's IsFido path.
    ''' </summary>
    Public Function Save(ByVal fileWriter As StreamWriter, ByVal numeric As Boolean, ByVal l_tipo_valuta As Byte, Optional ByVal IsFido As Boolean = False) As Boolean
        Dim stringa_temp As String

        Try
            stringa_temp = m_decorrenza.ToString(DTFI.ShortDatePattern)
            If Not IsFido Then
                ' The stored fraction is written back as a percentage with three decimals. For
                ' example, 0.0525 is written as 5.250 in the current culture's notation, which
                ' load divides by 100 again.
                stringa_temp &= vbTab & FormatNumber(m_parametro * 100.0#, 3, TriState.True, TriState.False, TriState.True)
            End If
            ' The sentinel is written as the keyword that load accepts for the same numeric flag.
            If m_limite = System.Int64.MaxValue Then
                If numeric Then
                    stringa_temp &= vbTab & "nessun_limite"
                Else
                    stringa_temp &= vbTab & "Nessun limite"
                End If
            Else
                If l_tipo_valuta = VALUTA_LIRE Then
                    stringa_temp &= vbTab & FormatNumber(m_limite, 0, TriState.True, TriState.False, TriState.True)
                Else
                    ' Euro limits go through Scala_arrotonda_EURO and are written with two
                    ' decimals; lire limits are written as whole numbers with grouping.
                    stringa_temp &= vbTab & FormatNumber(Scala_arrotonda_EURO(m_limite), 2, TriState.True, TriState.False, TriState.True)
                End If
            End If
            If Not IsFido Then
                If numeric Then
                    ' Numeric mode writes the enum's integer value and text mode writes its member
                    ' name; tipo_competenza_TryParse reads both forms back.
                    stringa_temp &= vbTab & CInt(m_tipo).ToString
                Else
                    stringa_temp &= vbTab & m_tipo.ToString
                End If
            End If
            ' Note and message are always written, giving the version 2 layout.
            stringa_temp &= vbTab & m_nota & vbTab & m_messaggio
            fileWriter.WriteLine(stringa_temp)
        Catch err As Exception
            ' Any exception returns False, and the line may not have been written.
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Parses a line laid out as date, rate, limit, note and message, with the type supplied by the
    ''' caller. Unlike load, error messages carry no row prefix and replace err_msg instead of
    ''' appending to it.
    ''' </summary>
    Public Function load_in_sequenza(ByVal input_string As String, ByVal l_tipo_valuta As Byte, ByVal l_tipo As tipo_competenza, ByVal numeric As Boolean, ByRef err_msg As String) As Boolean
        Dim indice As Integer
        Dim valore_double As Double

        ' A line that is empty or made only of tabs counts as success and leaves every field
        ' unchanged, so the caller cannot tell it from a parsed row by the result alone.
        If String.IsNullOrEmpty(input_string.Trim(CChar(vbTab))) Then
            Return True
        End If

        ' Fields are reset first, so a row without a note or message does not keep values from an
        ' earlier load.
        m_parametro = 0.0#
        m_limite = Int64.MaxValue
        m_tipo = l_tipo
        m_nota = ""
        m_messaggio = ""

        indice = InStr(1, input_string, vbTab, CompareMethod.Text)
        If indice <= 1 Then
            err_msg = "data decorrenza non trovata"
            Return False
        End If

        If Not CalcolaData(Left(input_string, indice - 1), m_decorrenza, -1) Then
            err_msg = "data decorrenza non valida"
            Return False
        End If

        input_string = Trim(Right(input_string, Len(input_string) - indice))

        indice = InStr(1, input_string, vbTab, CompareMethod.Text)
        If indice <= 1 Then
            err_msg = "valore parametro (tasso/aliquota) non trovato"
            Return False
        End If

        ' Same rate rules as load: a signed decimal percentage from 0 to 100, divided by 100 after
        ' the range check.
        If Not Double.TryParse(Left(input_string, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, STILE_CULTURA, m_parametro) Then
            err_msg = "valore parametro (tasso/aliquota) non valido"
            Return False
        End If

        If ((m_parametro < 0.0#) Or (m_parametro > 100.0#)) Then
            err_msg = "valore parametro (tasso/aliquota) fuori dai limiti consentiti"
            Return False
        End If

        m_parametro = m_parametro / 100.0#

        input_string = Trim(Right(input_string, Len(input_string) - indice))

        indice = InStr(1, input_string, vbTab, CompareMethod.Text)
        If indice <= 1 Then
            err_msg = "valore limite (fido) non trovato"
            Return False
        End If

        ' Same no-limit keywords and currency rules as load: lire stay whole, euro go to
        ' millionths, and values over the maximum become the sentinel.
        If numeric AndAlso (String.Compare(Left(input_string, indice - 1).Trim, Int64.MaxValue.ToString, True) = 0 OrElse _
                     String.Compare(Left(input_string, indice - 1).Trim, "nessun_limite", True) = 0 OrElse _
                     String.Compare(Left(input_string, indice - 1).Trim, Replace("nessun_limite", "_", " "), True) = 0) Then
            m_limite = System.Int64.MaxValue
        Else
            If (Not numeric) AndAlso (String.Compare(Left(input_string, indice - 1).Trim, "Nessun limite", True) = 0) Then
                m_limite = System.Int64.MaxValue
            Else
                If l_tipo_valuta = VALUTA_LIRE Then
                    If (Not Long.TryParse(Left(input_string, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, STILE_CULTURA, m_limite)) Then
                        err_msg = "valore limite (fido) non valido"
                        Return False
                    End If
                    If (m_limite > MAX_VALUE_LIRA) Then
                        m_limite = System.Int64.MaxValue
                    End If
                Else
                    If (Not Double.TryParse(Left(input_string, indice - 1), NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands, STILE_CULTURA, valore_double)) Then
                        err_msg = "valore limite (fido) non valido"
                        Return False
                    End If

                    If valore_double > MAX_VALUE_EURO Then
                        m_limite = System.Int64.MaxValue
                    Else
                        m_limite = CLng(1000000 * valore_double)
                    End If
                End If
            End If
        End If

        ' Negative limits are rejected after conversion, the same as in load.
        If m_limite < 0 Then
            err_msg = "Valore negativo del limite (fido) non ammesso"
            Return False
        End If

        input_string = Trim(Right(input_string, Len(input_string) - indice))

        indice = InStr(1, input_string, vbTab, CompareMethod.Text)
        ' With no tab after the note the rest of the line is the note; otherwise the message runs
        ' up to the next tab or the end of the line.
        If indice = 0 Then
            m_nota = input_string
            m_messaggio = ""
        Else
            m_nota = Left(input_string, indice - 1)

            input_string = Trim(Right(input_string, Len(input_string) - indice))

            indice = InStr(1, input_string, vbTab, CompareMethod.Text)
            If indice < 1 Then
                indice = Len(input_string) + 1
            End If

            m_messaggio = Left(input_string, indice - 1)
        End If

        Return True
    End Function
End Class
