''' <summary>
''' Provides shared date predicates and sort comparers for rows of conditions, of scalare and of
''' movements. Each predicate checks one date of a row against the shared field data_confronto, so a
''' caller must set that field before using any of them; left unset, it holds the default Date
''' value. Each comparer returns a negative, zero or positive Integer. Most comparers order on one
''' date first and break ties on a second date or on a net amount of avere minus dare, optionally
''' plus a rettifica. Rows equal on every key compared return 0, so a sort that isn't stable may
''' reorder them.
''' </summary>
Public Class comparatore

    ' funzioni di controllo della limite della data

    ' limite date

    Public Shared data_confronto As Date


    ''' <summary>
    ''' Returns True when decorrenza falls on or before data_confronto. Date.Compare compares the
    ''' full tick value, so a row at 10:00 on the same day as a limit at midnight counts as later
    ''' and gives False.
    ''' </summary>
    Public Shared Function DecorrenzaCostoNonSuccessiva(ByVal x As riga_condizioni_competenza) As Boolean
        Return Date.Compare(x.decorrenza, data_confronto) <= 0
    End Function


    ''' <summary>
    ''' Each date comes in two forms: the Precedente form excludes a row dated exactly at
    ''' data_confronto (&lt; 0), and the NonSuccessiva form includes it (&lt;= 0).
    ''' </summary>
    Public Shared Function ValutaScalarePrecedente(ByVal x As riga_scalare) As Boolean
        Return Date.Compare(x.valuta, data_confronto) < 0
    End Function

    Public Shared Function ValutaScalareNonSuccessiva(ByVal x As riga_scalare) As Boolean
        Return Date.Compare(x.valuta, data_confronto) <= 0
    End Function


    Public Shared Function ValutaMovimentiPrecedente(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.valuta, data_confronto) < 0
    End Function

    Public Shared Function ValutaMovimentiNonSuccessiva(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.valuta, data_confronto) <= 0
    End Function

    ''' <summary>
    ''' The operation date is the data field. The two following pairs repeat the same test on valuta
    ''' and on data_disponibilità.
    ''' </summary>
    Public Shared Function OperazioneMovimentiPrecedente(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.data, data_confronto) < 0
    End Function

    Public Shared Function OperazioneMovimentiNonSuccessiva(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.data, data_confronto) <= 0
    End Function

    Public Shared Function DisponibilitàMovimentiPrecedente(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.data_disponibilità, data_confronto) < 0
    End Function

    Public Shared Function DisponibilitàMovimentiNonSuccessiva(ByVal x As riga_movimenti) As Boolean
        Return Date.Compare(x.data_disponibilità, data_confronto) <= 0
    End Function

    ' funzioni di confronto per ordinamento

    Public Shared Function ComparaCostiByDecorrenzaLimite( _
ByVal x As riga_condizioni_competenza, _
ByVal y As riga_condizioni_competenza) As Integer
        ' Orders by decorrenza first. Only when the dates match does limite decide, ascending. For
        ' example, with the same decorrenza and limite 1000 against 5000, the result is -1.
        Dim comp As Integer
        comp = Date.Compare(x.decorrenza, y.decorrenza)

        ' When both decorrenza and limite are equal, comp keeps the 0 that Date.Compare returned.
        If (comp = 0) Then

            If (x.limite < y.limite) Then
                comp = -1
            ElseIf (x.limite > y.limite) Then
                comp = 1
            End If


        End If


        Return comp
    End Function

    Public Shared Function ComparaScalareByDataValuta( _
ByVal x As riga_scalare, _
ByVal y As riga_scalare) As Integer
        ' Uses valuta alone, so rows with equal valuta compare as 0.
        Return Date.Compare(x.valuta, y.valuta)
    End Function


    Public Shared Function ComparaMovimentiByPosizione(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        ' The result is spelled out as -1, 0 or 1 from posizione ascending, instead of being
        ' derived from a difference.
        If (x.posizione < y.posizione) Then Return -1
        If (x.posizione = y.posizione) Then Return 0
        Return 1
    End Function

    Public Shared Function ComparaMovimentiByFlagOrdine(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        ' Same three-way scheme as ComparaMovimentiByPosizione, applied to flag_ordine ascending.
        If (x.flag_ordine < y.flag_ordine) Then Return -1
        If (x.flag_ordine = y.flag_ordine) Then Return 0
        Return 1
    End Function

    Public Shared Function ComparaMovimentiByDataValuta(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Return Date.Compare(x.valuta, y.valuta)
    End Function

    Public Shared Function ComparaMovimentiByDataDisponibilità(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Return Date.Compare(x.data_disponibilità, y.data_disponibilità)
    End Function

    Public Shared Function ComparaMovimentiByDataOperazione(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Return Date.Compare(x.data, y.data)
    End Function

    Public Shared Function ComparaMovimentiByDataOperazioneValuta(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        ' Orders by data. Only rows on the same data fall through to the valuta comparison.
        risultato = Date.Compare(x.data, y.data)

        If (risultato = 0) Then
            risultato = Date.Compare(x.valuta, y.valuta)

        End If

        Return risultato

    End Function


    Public Shared Function ComparaMovimentiByDataOperazioneValutaPrimaDare(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        risultato = Date.Compare(x.data, y.data)

        If (risultato = 0) Then

            risultato = Date.Compare(x.valuta, y.valuta)

            If (risultato = 0) Then

                ' The third key is the net avere - dare, ascending, so the row with more dare
                ' comes first. For example, x with dare 100 has net -100, and y with avere 50 has
                ' net 50; since -100 < 50, the result is -1 and x sorts first.
                If (x.avere - x.dare < y.avere - y.dare) Then
                    risultato = -1
                ElseIf (x.avere - x.dare > y.avere - y.dare) Then
                    risultato = 1
                End If

            End If

        End If

        Return risultato
    End Function

    Public Shared Function ComparaMovimentiByDataValutaPrimaAvereRettBanca(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        risultato = Date.Compare(x.valuta, y.valuta)

        If (risultato = 0) Then
            ' Within the same valuta, the net avere - dare + rettifica_banca is compared in
            ' descending order, so the larger net sorts first. For example, x net 200 against y
            ' net -50 gives -1. Equal nets leave risultato at 0.
            If (x.avere - x.dare + x.rettifica_banca > y.avere - y.dare + y.rettifica_banca) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_banca < y.avere - y.dare + y.rettifica_banca) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function


    Public Shared Function ComparaMovimentiByDataValutaPrimaDareRettBanca(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        risultato = Date.Compare(x.valuta, y.valuta)

        If (risultato = 0) Then
            ' Mirror of the previous comparer: the same net including rettifica_banca, but
            ' ascending, so the more negative net comes first.
            If (x.avere - x.dare + x.rettifica_banca < y.avere - y.dare + y.rettifica_banca) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_banca > y.avere - y.dare + y.rettifica_banca) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function

    Public Shared Function ComparaMovimentiByDataValutaPrimaAvereRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        risultato = Date.Compare(x.valuta, y.valuta)

        If (risultato = 0) Then
            ' Same descending rule as the rettifica_banca version, but the net uses
            ' rettifica_ricalcolo instead.
            If (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function


    Public Shared Function ComparaMovimentiByDataValutaPrimaDareRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        risultato = Date.Compare(x.valuta, y.valuta)

        If (risultato = 0) Then
            ' Ascending counterpart of the previous comparer: within one valuta, the lower net
            ' avere - dare + rettifica_ricalcolo sorts first.
            If (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function


    Public Shared Function ComparaMovimentiByDataDisponibilitàPrimaAvereRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        ' Same pair of descending and ascending net tie-breaks as the valuta versions, but the
        ' primary key is data_disponibilità.
        risultato = Date.Compare(x.data_disponibilità, y.data_disponibilità)

        If (risultato = 0) Then
            If (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function

    Public Shared Function ComparaMovimentiByDataDisponibilitàPrimaDareRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        ' Ascending net tie-break on data_disponibilità. For example, nets -30 and 10 give -1.
        risultato = Date.Compare(x.data_disponibilità, y.data_disponibilità)

        If (risultato = 0) Then
            If (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function

    Public Shared Function ComparaMovimentiByDataOperazionePrimaAvereRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        ' The last pair uses data, the operation date, as primary key. Here the net including
        ' rettifica_ricalcolo is descending.
        risultato = Date.Compare(x.data, y.data)

        If (risultato = 0) Then
            If (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function

    Public Shared Function ComparaMovimentiByDataOperazionePrimaDareRettRicalc(ByVal x As riga_movimenti, ByVal y As riga_movimenti) As Integer
        Dim risultato As Integer

        ' Ascending net tie-break on data, so among rows with the same data the one with more dare
        ' plus a negative rettifica_ricalcolo comes first.
        risultato = Date.Compare(x.data, y.data)

        If (risultato = 0) Then
            If (x.avere - x.dare + x.rettifica_ricalcolo < y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = -1
            ElseIf (x.avere - x.dare + x.rettifica_ricalcolo > y.avere - y.dare + y.rettifica_ricalcolo) Then
                risultato = 1
            End If
        End If

        Return risultato
    End Function


    Public Shared Function ComparaPeriodi( _
    ByVal anno_1 As Integer, _
    ByVal quarto_1 As Byte, _
    ByVal anno_2 As Integer, _
    ByVal quarto_2 As Byte _
    ) As Integer

        ' Compares a period given as anno plus quarto: anno decides first, and quarto only within
        ' the same anno. For example, anno 10 quarto 3 against anno 10 quarto 1 returns 1.
        If (anno_1 > anno_2) OrElse (anno_1 = anno_2 And quarto_1 > quarto_2) Then
            Return 1
        End If

        If (anno_1 = anno_2 And quarto_1 = quarto_2) Then
            Return 0
        End If

        ' Any case left here has a smaller anno, or the same anno with a smaller quarto. For
        ' example, anno 9 quarto 4 against anno 10 quarto 1 returns -1.
        Return -1

    End Function
End Class
