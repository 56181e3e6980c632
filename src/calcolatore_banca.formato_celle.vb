' Turns raw cell values of a DataGridView into display text, choosing the rule from a numeric
' format code stored in each cell's Tag. The shared handler is meant to be called from a grid's
' CellFormatting event, together with the currency code that picks whole-unit or two-decimal
' output. Each recognised branch writes the text back into e.Value and sets FormattingApplied.
' Empty values, unknown codes and failed conversions leave FormattingApplied False so the grid
' applies its own formatting.
Partial Public Class calcolatore_banca
    Implements IDisposable
#Region " Variabili private "

#Region "Enumeratori privati"
    ''' <summary>
    ''' Values compared with CInt of the cell Tag; a Tag of Nothing converts to 0 and so falls under
    ''' testo.
    ''' </summary>
    Private Enum tipo_formato
        testo = 0
        data = 1
        giorni = 2
        tasso = 3
        valuta = 4
        numeri = 5
        interessi = 6
        limite = 7
    End Enum
#End Region
#End Region

#Region "Funzioni statiche pubbliche"
    Public Shared Sub DataGrid_CellFormatting(ByVal l_DataGrid As DataGridView, ByVal l_tipo_valuta As Byte, ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim testo As String

#If DEBUG Then
        Debug.WriteLine("CellFormattingEventArgs triggered")
#End If
        If Not IsNothing(e) Then
            '***se sono sulla riga delle colonne esco
            If e.RowIndex < 0 Then
#If DEBUG Then
                Debug.WriteLine("Exiting from subroutine: it was the column title line")
#End If
                Exit Sub
            End If
#If DEBUG Then
            Debug.WriteLine("Formatting row" & e.RowIndex & ":" & e.ColumnIndex)
#End If
        Else
            Exit Sub
        End If
        ' Reset before any early exit so the grid's own formatting runs when nothing below handles
        ' the cell.
        e.FormattingApplied = False
        If e.Value Is Nothing Then
            Exit Sub
        ElseIf String.IsNullOrEmpty(CStr(e.Value)) Then
#If DEBUG Then
            Debug.WriteLine("Il valore è null oppure vuoto, uscendo...")
#End If
            Exit Sub
        End If
        Try
            Dim l_valore As Long
            Select Case CInt(l_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag)
                Case tipo_formato.interessi, tipo_formato.valuta
#If DEBUG Then
                    Debug.WriteLine("Formatting for import/interest")
#End If
                    ' Lire amounts are shown whole; any other currency goes through
                    ' Scala_arrotonda_EURO and shows two decimals.
                    If l_tipo_valuta = VALUTA_LIRE Then
                        testo = FormatNumber(CLng(e.Value), 0, TriState.True, TriState.False, TriState.True)
                    Else
                        testo = FormatNumber(funzioni_generali.Scala_arrotonda_EURO(CLng(e.Value)), 2, TriState.True, TriState.False, TriState.True)
                    End If
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.numeri
#If DEBUG Then
                    Debug.WriteLine("Formatting for generic import")
#End If
                    If l_tipo_valuta = VALUTA_LIRE Then
                        ' Scales the value down before rounding, e.g. 2500000 becomes 2500 in
                        ' lire, or 2.5 otherwise, and is then shown with no decimals.
                        testo = FormatNumber(funzioni_generali.Arrotonda(CDbl(e.Value) / 1000), 0, TriState.True, TriState.False, TriState.True)
                    Else
                        testo = FormatNumber(funzioni_generali.Arrotonda(CDbl(e.Value) / 1000 ^ 2), 0, TriState.True, TriState.False, TriState.True)
                    End If
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.data
                    ' Dates before 1900 are shown as an empty cell instead of a date.
                    If CDate(e.Value).Year >= 1900 Then
                        testo = CDate(e.Value).ToString(DTFI.ShortDatePattern)
                    Else
                        testo = ""
                    End If
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.giorni
                    l_valore = CLng(e.Value)
                    ' Day counts use no digit grouping, so 1500 shows as "1500" rather than
                    ' "1.500" or "1,500".
                    testo = FormatNumber(l_valore, 0, TriState.True, TriState.False, TriState.False)
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.tasso
                    ' A stored fraction becomes a percentage with three decimals, e.g. 0.05375
                    ' shows as 5.375.
                    testo = FormatNumber(CDbl(e.Value) * 100, 3, TriState.True, TriState.False, TriState.True)
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.limite
                    l_valore = CLng(e.Value)
                    ' Long.MaxValue marks the absence of a limit and is shown as text instead of a
                    ' number.
                    If l_valore = Long.MaxValue Then
                        testo = "Nessun limite"
                    Else
                        If l_tipo_valuta = VALUTA_LIRE Then
                            testo = FormatNumber(l_valore, 0, TriState.True, TriState.False, TriState.True)
                        Else
                            testo = FormatNumber(funzioni_generali.Scala_arrotonda_EURO(CLng(e.Value)), 2, TriState.True, TriState.False, TriState.True)
                        End If
                    End If
                    e.Value = testo
                    e.FormattingApplied = True
                    Exit Sub
                Case tipo_formato.testo
                    ' Text is left unchanged, but it is marked as formatted so the grid does not
                    ' format it again.
                    e.FormattingApplied = True
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            e.FormattingApplied = False
        End Try
    End Sub
#End Region
End Class
