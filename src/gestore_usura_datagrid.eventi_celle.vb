' Handles the formatting, parsing and validation events of m_usura_DataGrid for a table of
' amounts, percentage rates, dates and account or adjustment types. CellValidating parses the text
' typed into an editable cell, checks its range and stores the result in the shared field
' m_validated_value. CellParsing then reads that field, not the typed text, and converts it to the
' stored form: euro amounts as Long times 1,000,000, percentages divided by 100, and enum values
' for the combo columns. CellFormatting turns stored values back into display text. Rows that are
' neither lire nor euro rows are treated as total rows and follow m_tot_valuta.
Imports CG_static_methods

Partial Public Class gestore_usura_datagrid


    ''' <summary>
    ''' Builds the display text for a cell from its stored value. It picks the format by column and
    ''' by the row's currency (lire, euro, or a total row that follows m_tot_valuta). When
    ''' FormattingApplied is True the grid shows e.Value unchanged.
    ''' </summary>
    Private Sub m_usura_DataGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles m_usura_DataGrid.CellFormatting

        If IsNothing(e) Then
            Exit Sub
        End If

        If e.RowIndex < 0 Then
            Exit Sub
        End If

        ' Reset before the early exits, so header rows and null or empty values keep the grid's
        ' default formatting.
        e.FormattingApplied = False

        If e.Value Is Nothing Then
            Exit Sub
        End If

        If String.IsNullOrEmpty(CStr(e.Value)) Then
            Exit Sub
        End If

        Try

            ' Each branch writes its text into e.Value and sets FormattingApplied; columns matched
            ' by no case keep default formatting.
            Select Case e.ColumnIndex

                Case m_Iaccordato, _
                     m_Iaccscoperto

                    ' On total rows the m_Iaccscoperto cell is a label rather than a number,
                    ' showing the currency symbol of the totals.
                    If e.ColumnIndex = m_Iaccscoperto And Not (IsRowEuro(e.RowIndex) Or IsRowLire(e.RowIndex)) Then
                        If m_tot_valuta = VALUTA_LIRE Then
                            e.Value = "TOTALI (£)"
                        Else
                            e.Value = "TOTALI (€)"
                        End If
                        e.FormattingApplied = True
                    Else
                        ' Amounts are stored as Long; euro amounts are scaled by 1,000,000 during
                        ' parsing.
                        Dim value_long As Long = CLng(e.Value)
                        Dim Str_value As String

                        ' Long.MaxValue is the stored marker for no credit limit, set in
                        ' CellValidating for empty input, "Nessun limite" or values above the
                        ' maximum.
                        If value_long = Long.MaxValue Then
                            Str_value = "Nessun limite"
                        Else
                            ' Lire rows, and total rows when totals are in lire, show whole
                            ' numbers with digit grouping and no parentheses for negatives.
                            If IsRowLire(e.RowIndex) OrElse _
                                ((Not (IsRowEuro(e.RowIndex))) AndAlso m_tot_valuta = VALUTA_LIRE) Then
                                Str_value = FormatNumber(value_long, 0, TriState.True, TriState.False, TriState.True)
                            Else
                                ' Euro rows go through Scala_arrotonda_EURO and are shown with two
                                ' decimals. For example, 1500.5 typed by the user is stored as
                                ' 1500500000.
                                Str_value = FormatNumber(Scala_arrotonda_EURO(CLng(e.Value)), 2, TriState.True, TriState.False, TriState.True)
                            End If
                        End If

                        e.Value = Str_value

                        e.FormattingApplied = True

                        Exit Sub

                    End If

                Case m_Inumeri, _
                     m_Imaxscoperto, _
                     m_Iinteressi, _
                     m_ICMS, _
                     m_Ispese, _
                     m_Ialtrespese, _
                     m_Irettificausura_interessi, _
                     m_Irettificausura_CMS, _
                     m_Irettificausura_spese, _
                     m_Iannualizzati, _
                     m_INONannualizzati, _
                     m_Irettificausura_NONannualizzati, _
                     m_Itotale, _
                     m_IdebordoCMS, _
                     m_Icapienza

                    ' The currency test matches the m_Iaccordato branch: lire rows, or total rows
                    ' in lire, show whole numbers. Euro rows, or total rows in euro, show two
                    ' decimals.
                    If (IsRowLire(e.RowIndex)) OrElse _
                        ((Not (IsRowEuro(e.RowIndex))) AndAlso m_tot_valuta = VALUTA_LIRE) Then
                        Dim value_long As Long

                        value_long = CLng(e.Value)

                        ' Zero is blanked only in m_IdebordoCMS and m_Icapienza, because every
                        ' other column in this case is listed here and is printed even when zero.
                        If (value_long <> 0) Or _
                            (e.ColumnIndex = m_Inumeri) Or _
                            (e.ColumnIndex = m_Imaxscoperto) Or _
                            (e.ColumnIndex = m_Iinteressi) Or _
                            (e.ColumnIndex = m_ICMS) Or _
                            (e.ColumnIndex = m_Ispese) Or _
                            (e.ColumnIndex = m_Ialtrespese) Or _
                            (e.ColumnIndex = m_Irettificausura_interessi) Or _
                            (e.ColumnIndex = m_Irettificausura_CMS) Or _
                            (e.ColumnIndex = m_Irettificausura_spese) Or _
                            (e.ColumnIndex = m_Iannualizzati) Or _
                            (e.ColumnIndex = m_INONannualizzati) Or _
                            (e.ColumnIndex = m_Irettificausura_NONannualizzati) Or _
                            (e.ColumnIndex = m_Itotale) Then
                            e.Value = FormatNumber(value_long, 0, TriState.True, TriState.False, TriState.True)
                        Else
                            e.Value = ""
                        End If
                    ElseIf (IsRowEuro(e.RowIndex)) OrElse _
                        ((Not (IsRowLire(e.RowIndex))) AndAlso m_tot_valuta = VALUTA_EURO) Then
                        ' Visualizzazione in euro e centesimi di euro
                        Dim value_double As Double
                        ' The stored Long is converted from its million-scaled form before the
                        ' zero test, so the test applies to the euro amount shown on screen.
                        value_double = Scala_arrotonda_EURO(CLng(e.Value))
                        ' Same rule as the lire branch: only m_IdebordoCMS and m_Icapienza show a
                        ' blank for zero.
                        If (value_double <> 0) Or _
                            (e.ColumnIndex = m_Inumeri) Or _
                            (e.ColumnIndex = m_Imaxscoperto) Or _
                            (e.ColumnIndex = m_Iinteressi) Or _
                            (e.ColumnIndex = m_ICMS) Or _
                            (e.ColumnIndex = m_Ispese) Or _
                            (e.ColumnIndex = m_Ialtrespese) Or _
                            (e.ColumnIndex = m_Irettificausura_interessi) Or _
                            (e.ColumnIndex = m_Irettificausura_CMS) Or _
                            (e.ColumnIndex = m_Irettificausura_spese) Or _
                            (e.ColumnIndex = m_Iannualizzati) Or _
                            (e.ColumnIndex = m_INONannualizzati) Or _
                            (e.ColumnIndex = m_Irettificausura_NONannualizzati) Or _
                            (e.ColumnIndex = m_Itotale) Then
                            e.Value = FormatNumber(value_double, 2, TriState.True, TriState.False, TriState.True)
                        Else
                            e.Value = ""
                        End If
                    Else
                        ' Reached for total rows when m_tot_valuta is neither VALUTA_LIRE nor
                        ' VALUTA_EURO; no amount is shown.
                        e.Value = ""
                    End If

                    e.FormattingApplied = True
                    Exit Sub

                Case m_Iteg, _
                     m_IaliquotaCMS
                    Dim valueD As Double
                    Dim Str_value As String

                    ' These rates are stored as fractions. For example, 0.12345 becomes 12.345 and
                    ' is shown with three decimals and a % sign.
                    valueD = CDbl(e.Value) * 100

                    ' Values beyond ±100% are shown only as a bound, not as a number.
                    If valueD > 100 Then
                        Str_value = ">100%"
                    ElseIf valueD < -100 Then
                        Str_value = "<-100%"
                    Else
                        Str_value = FormatNumber(valueD, 3, TriState.True, TriState.False, TriState.True) & "%"
                    End If

                    e.Value = Str_value

                    e.FormattingApplied = True

                Case m_Isogliausura, _
                     m_IsogliaCMS, _
                     m_Itegmedio

                    Dim valueD As Double
                    Dim Str_value As String

                    ' Thresholds are stored as fractions, as CellParsing divides the entered
                    ' percentage by 100.
                    valueD = CDbl(e.Value) * 100

                    ' A threshold of zero or below is shown blank, which matches CellValidating
                    ' storing 0 for an empty entry.
                    If valueD > 0 Then
                        If valueD > 100 Then
                            Str_value = ">100%"
                        Else
                            Str_value = FormatNumber(valueD, 3, TriState.True, TriState.False, TriState.True) & "%"
                        End If
                    Else
                        Str_value = ""
                    End If

                    e.Value = Str_value

                    e.FormattingApplied = True

                Case m_Itrimestre
                    ' Only lire and euro rows show a date; total rows leave this column blank.
                    If (IsRowEuro(e.RowIndex)) Or (IsRowLire(e.RowIndex)) Then
                        ' Dates before 1900 are shown blank, so placeholder dates do not appear.
                        If (CDate(e.Value).Year >= 1900) Then
                            e.Value = CDate(e.Value).ToString(DTFI.ShortDatePattern)
                        Else
                            e.Value = ""
                        End If
                    Else
                        e.Value = ""
                    End If

                    e.FormattingApplied = True
                ' The value is marked as formatted without being changed, so it is displayed as
                ' stored.
                Case Is = m_Itipovaluta
                    e.FormattingApplied = True
                    Exit Sub

                Case m_Itipoconto
                    ' Reads the underlying cell value from the grid rather than e.Value, converts
                    ' it to tipo_conto_usura and shows its text.
                    e.Value = tipo_conto2stringa(CType(CInt(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value), tipo_conto_usura))
                    e.FormattingApplied = True

                Case Is = m_Itiporettifiche
                    e.Value = tipo_rettifica_competenze_usura2stringa(CType(CInt(m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value), tipo_rettifica_competenze_usura))
                    e.FormattingApplied = True

                ' Marked as formatted without changing e.Value.
                Case m_Irispetto
                    e.FormattingApplied = True
                Case Else

            End Select

        Catch ex As FormatException
            ' Only a FormatException is caught here; the cell then falls back to the grid's
            ' default formatting.
            e.FormattingApplied = False
        End Try

    End Sub


    ''' <summary>
    ''' Clears the error marker that CellValidating puts on an editable cell when its input is
    ''' rejected.
    ''' </summary>
    Private Sub m_usura_DataGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_usura_DataGrid.CellEndEdit

        If IsNothing(e) Then
            Exit Sub
        End If

        If IsColumnReadOnly(e.ColumnIndex) Then
            Exit Sub
        End If

        m_usura_DataGrid(e.ColumnIndex, e.RowIndex).ErrorText = Nothing

    End Sub

    ''' <summary>
    ''' Converts the edited cell into its stored value. It uses m_validated_value, which
    ''' CellValidating filled for the same cell; the grid raises CellValidating before CellParsing
    ''' when an edit is committed.
    ''' </summary>
    Private Sub m_usura_DataGrid_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles m_usura_DataGrid.CellParsing

        If IsNothing(e) Then
            Exit Sub
        End If

        If IsColumnReadOnly(e.ColumnIndex) Then
            Exit Sub
        End If

        Try

            Select Case e.ColumnIndex

                ' The no-limit marker Long.MaxValue is kept unscaled, so it is never multiplied by
                ' 1,000,000.
                Case m_Iaccordato
                    If CLng(m_validated_value) = Long.MaxValue Then
                        e.Value = Long.MaxValue
                    Else
                        ' Euro amounts are stored as Long times 1,000,000. For example, 12.34
                        ' becomes 12340000. Lire amounts are stored unchanged.
                        If IsRowEuro(e.RowIndex) Then
                            e.Value = CLng(1000000 * CDbl(m_validated_value))
                        Else
                            e.Value = CLng(m_validated_value)
                        End If
                    End If

                Case m_Inumeri, _
                     m_Imaxscoperto, _
                     m_Iinteressi, _
                     m_ICMS, _
                     m_Ispese, _
                     m_Ialtrespese, _
                     m_Irettificausura_interessi, _
                     m_Irettificausura_CMS, _
                     m_Irettificausura_spese, _
                     m_INONannualizzati, _
                     m_Irettificausura_NONannualizzati

                    ' * Attenzione: non specificati
                    ' i seguent campi perchè collegati a formule:
                    ' - m_Iinteressi_effettivi
                    ' - m_CMS_effettivi
                    ' - m_Ispese_effettive
                    ' - m_Itotale
                    If IsRowEuro(e.RowIndex) Then
                        ' Same scaling as m_Iaccordato. An empty entry was validated as 0 and is
                        ' stored as 0.
                        e.Value = CLng(1000000 * CDbl(m_validated_value))
                    Else
                        e.Value = CLng(m_validated_value)
                    End If

                Case m_IsogliaCMS, _
                     m_Isogliausura, _
                     m_Itegmedio
                    ' Percentages are stored as fractions. For example, an entry of 12.5 is stored
                    ' as 0.125, and CellFormatting multiplies by 100 to show it again.
                    e.Value = CDbl(m_validated_value) / 100
                Case Is = m_Itipoconto
                    ' m_validated_value already holds the enum value written by
                    ' verifica_combo_tipo_conto.
                    e.Value = CType(m_validated_value, tipo_conto_usura)

                Case Is = m_Itiporettifiche
                    e.Value = CType(m_validated_value, tipo_rettifica_competenze_usura)

            End Select

            ' Also set for columns with no case here, so for them e.Value is stored as the grid
            ' passed it.
            e.ParsingApplied = True

        Catch ex As FormatException

            ' On a FormatException the grid falls back to its own parsing of the formatted value.
            e.ParsingApplied = False


        End Try

    End Sub

    ''' <summary>
    ''' Checks the typed text of an editable cell and stores its parsed value in m_validated_value
    ''' for CellParsing. On any error the Finally block shows a message, marks the cell and cancels
    ''' the commit.
    ''' </summary>
    Private Sub m_usura_DataGrid_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles m_usura_DataGrid.CellValidating

        Dim err_msg As String = ""
        Dim err_detected As Boolean = False

        If IsNothing(e) Then
            Exit Sub
        End If

        If IsColumnReadOnly(e.ColumnIndex) Then
            Exit Sub
        End If


        ' e.Cancel is set to True only in the Finally block, when err_detected is True.
        e.Cancel = False

        If e.FormattedValue Is Nothing Then
            Exit Sub
        End If

        ' Leading and trailing spaces are removed before the empty checks and parsing.
        Dim valueStr As String = Trim(CStr(e.FormattedValue))
        Dim valueDbl As Double
        Dim valueLng As Long

        Try


            Select Case e.ColumnIndex

                Case Is = m_Iaccordato

                    ' An empty limit means no limit, stored as Long.MaxValue, and so does the text
                    ' "Nessun limite", compared without regard to case.
                    If String.IsNullOrEmpty(valueStr) Then
                        ' accordato oppure utilizzo e' vuoto
                        m_validated_value = Long.MaxValue
                    ElseIf String.Compare(valueStr, "Nessun limite", True) = 0 Then
                        m_validated_value = Long.MaxValue
                    ElseIf (IsRowLire(e.RowIndex)) Then
                        ' Lire values allow a sign and thousands separators but no decimal point.
                        ' Values above MAX_VALUE_LIRA become the no-limit marker instead of an
                        ' error.
                        If Not (Long.TryParse(valueStr, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, valueLng)) Then
                            err_msg = "Valore in Lire non corretto"
                            err_detected = True
                        ElseIf valueLng > riga_condizioni_competenza.MAX_VALUE_LIRA Then
                            m_validated_value = Long.MaxValue
                        Else
                            m_validated_value = valueLng
                        End If
                    Else
                        If Not (Double.TryParse(valueStr, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, valueDbl)) Then
                            err_msg = "Valore in Euro non corretto"
                            err_detected = True
                        ElseIf valueDbl > riga_condizioni_competenza.MAX_VALUE_EURO Then
                            ' Euro values also accept a decimal point; values above MAX_VALUE_EURO
                            ' become the no-limit marker.
                            m_validated_value = Long.MaxValue
                        Else
                            m_validated_value = valueDbl
                        End If
                    End If
                    If Not (err_detected) Then
                        ' Negative limits are rejected. The no-limit marker converts to a large
                        ' positive Double and passes this check.
                        If CDbl(m_validated_value) < 0 Then
                            err_msg = "Valore negativo non ammesso"
                            err_detected = True
                            ' Exit Sub inside Try still runs the Finally block, which reports the
                            ' error and cancels the edit.
                            Exit Sub
                        End If
                    End If

                Case m_Inumeri, _
                     m_Imaxscoperto, _
                     m_Iinteressi, _
                     m_ICMS, _
                     m_Ispese, _
                     m_Ialtrespese, _
                     m_Irettificausura_interessi, _
                     m_Irettificausura_CMS, _
                     m_Irettificausura_spese, _
                     m_INONannualizzati, _
                     m_Irettificausura_NONannualizzati
                    ' * Attenzione: non specificati
                    ' i seguent campi perchè collegati a formule:
                    ' - m_Iinteressi_effettivi
                    ' - m_CMS_effettivi
                    ' - m_Ispese_effettive
                    ' - m_Itotale

                    If String.IsNullOrEmpty(valueStr) Then
                        ' An empty amount is accepted as zero.
                        m_validated_value = 0
                        Exit Sub
                    End If

                    If (IsRowLire(e.RowIndex)) Then
                        ' Negative amounts are allowed here, but their absolute value must not
                        ' exceed MAX_VALUE_LIRA. Out-of-range values are errors, not no-limit
                        ' markers.
                        If Not (Long.TryParse(valueStr, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, valueLng)) OrElse _
                            Math.Abs(valueLng) > riga_condizioni_competenza.MAX_VALUE_LIRA Then
                            err_msg = "Valore in Lire non corretto"
                            err_detected = True
                        End If
                        ' Assigned even on error; in that case e.Cancel is set in the Finally
                        ' block.
                        m_validated_value = valueLng
                    Else
                        If Not (Double.TryParse(valueStr, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint Or System.Globalization.NumberStyles.AllowThousands, STILE_CULTURA, valueDbl)) OrElse _
                            Math.Abs(valueDbl) > riga_condizioni_competenza.MAX_VALUE_EURO Then
                            err_msg = "Valore in Euro non corretto"
                            err_detected = True
                        End If
                        m_validated_value = valueDbl
                    End If


                Case m_IsogliaCMS, _
                     m_Isogliausura, _
                     m_Itegmedio

                    ' A % sign typed by the user is removed, so "12,5%" and "12,5" are read the
                    ' same way.
                    valueStr = valueStr.Replace("%", Nothing)
                    If String.IsNullOrEmpty(valueStr) Then
                        m_validated_value = 0
                        Exit Sub
                    End If

                    ' No thousands separators are allowed for thresholds.
                    If Not (Double.TryParse(valueStr, System.Globalization.NumberStyles.AllowLeadingWhite Or System.Globalization.NumberStyles.AllowTrailingWhite Or System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowDecimalPoint, STILE_CULTURA, valueDbl)) Then
                        err_msg = "Valore della soglia non corretto"
                        err_detected = True
                    End If
                    ' When TryParse fails valueDbl is 0, so these range checks keep the parse
                    ' error message. Otherwise the last failing check sets the message shown.
                    If valueDbl < 0 Then
                        err_msg = "Valore negativo della soglia non ammesso"
                        err_detected = True
                    End If
                    If valueDbl > 100 Then
                        err_msg = "Valore percentuale della soglia tasso eccedente il limite " & _
                            "massimo consentito"
                        err_detected = True
                    End If
                    ' Stored as the percentage number; CellParsing divides it by 100.
                    m_validated_value = valueDbl

                Case Is = m_Itipoconto
                    ' The last row of the grid is not checked.
                    If e.RowIndex < m_usura_DataGrid.Rows.Count - 1 Then
                        err_detected = verifica_combo_tipo_conto(valueStr, e.RowIndex, e.ColumnIndex, m_validated_value, err_msg)
                    End If

                Case Is = m_Itiporettifiche
                    If e.RowIndex < m_usura_DataGrid.Rows.Count - 1 Then
                        err_detected = verifica_combo_tipo_rettifiche(valueStr, e.RowIndex, e.ColumnIndex, m_validated_value, err_msg)
                    End If
            End Select
            ' Leaving here still passes through Finally; the error branch runs only if a check
            ' above set err_detected.
            Exit Sub
        Catch ex As Exception
            ' Any runtime exception during checking, such as a failed conversion, is reported as
            ' an input error.
            err_detected = True
            err_msg = "Errore di runtime nella conversione numerica del valore inserito."
        Finally
            ' Shows one message box, titles it with MSG0x0000, sets the cell's error text and
            ' cancels, so the cell stays in edit mode.
            If err_detected Then
                MsgBox(err_msg, MsgBoxStyle.Critical, MSG0x0000)
                m_usura_DataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Valore non corretto"
                e.Cancel = True
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Returns True when the text is not an accepted account type, filling err_msg. On success it
    ''' writes the enum value to validated_value, which CellValidating passes as m_validated_value.
    ''' </summary>
    Private Function verifica_combo_tipo_conto(ByVal value As String, ByVal RowIndex As Integer, _
                                               ByVal ColumnIndex As Integer, _
                                               ByRef validated_value As Object, _
                                               ByRef err_msg As String) As Boolean

        Dim tipo_conto As tipo_conto_usura

        Dim m_dataGridComboBox As DataGridViewComboBoxColumn = CType(m_usura_DataGrid.Columns(ColumnIndex), DataGridViewComboBoxColumn)

        err_msg = ""
        ' tipo_conto_TryParse_RESTRICTED decides which strings are accepted; validated_value is
        ' left unchanged when it fails.
        If Not tipo_conto_TryParse_RESTRICTED(value, tipo_conto) Then
            err_msg = "Tipologia di conto non valida."
            Return True
        End If
        validated_value = tipo_conto
        Return False
    End Function

    ''' <summary>
    ''' Same contract as verifica_combo_tipo_conto, for tipo_rettifica_competenze_usura. True means
    ''' invalid, and the parsed value is written only on success.
    ''' </summary>
    Private Function verifica_combo_tipo_rettifiche(ByVal value As String, ByVal RowIndex As Integer, _
                                                    ByVal ColumnIndex As Integer, _
                                                    ByRef validated_value As Object, _
                                                    ByRef err_msg As String) As Boolean

        Dim tipo_rett As tipo_rettifica_competenze_usura

        Dim m_dataGridComboBox As DataGridViewComboBoxColumn = CType(m_usura_DataGrid.Columns(ColumnIndex), DataGridViewComboBoxColumn)

        err_msg = ""
        ' On failure err_msg explains the error and validated_value keeps its previous content.
        If Not tipo_rettifica_competenze_usura_TryParse_RESTRICTED(value, tipo_rett) Then
            err_msg = "Tipologia di rettifica non valida."
            Return True
        End If
        validated_value = tipo_rett
        Return False
    End Function

End Class
