' Converts the members of several usury-loading and rectification enumerations into Italian
' display texts, builds string arrays of those texts for combo boxes, and maps texts or numbers
' back to members. Every lookup treats a member's position in Enum.GetValues as its numeric value,
' because the position found is returned or cast as the member. For two of the enumerations, combo
' boxes keep a fixed head of items, and the later positions are appended or removed as "manual"
' entries. The last method writes the grid's headers and formatted cells to a tab-separated text
' file chosen through a save dialog.
Imports System.IO

Partial Public Class gestore_usura_datagrid

    '----------
    'tipo_caricamento_numeri_usura
    '----------
    Public Shared Function tipo_caricamento_numeri_associa_indice(ByRef l_controllo_item As Object) As tipo_caricamento_numeri_usura
        ' Counts the members walked so far. When a display text matches the combo item, that count
        ' is the member's position and becomes the returned value.
        Dim count As Integer = 0

        For Each value In System.Enum.GetValues(GetType(tipo_caricamento_numeri_usura))
            ' The comparison ignores case and tests the display text against the item cast to a
            ' string.
            If String.Compare(tipo_caricamento_numeri_usura2stringa(value), CType(l_controllo_item, String), True) = 0 Then
                Return count
            Else
                count = count + 1
            End If
        Next value

        ' If no text matches, the method returns banca instead of failing.
        Return tipo_caricamento_numeri_usura.banca
    End Function

    '----------
    'tipo_caricamento_competenze
    '----------
    Public Shared Function elenco_tipo_caricamento_competenze_usura() As Array
        Dim tmp_array As Array
        Dim tmp_string_array As System.Array
        Dim count As Integer

        ' GetValues is zero-based, so slot i of the result holds the text of the i-th member. The
        ' result therefore lines up with combo indexes.
        tmp_array = System.Enum.GetValues(GetType(tipo_caricamento_competenze_usura))

        ' The length is the upper bound + 1, one slot per member.
        tmp_string_array = Array.CreateInstance(GetType(String), tmp_array.GetUpperBound(0) + 1)

        For count = tmp_array.GetLowerBound(0) To tmp_array.GetUpperBound(0)
            tmp_string_array.SetValue(tipo_caricamento_competenze_usura2stringa(tmp_array.GetValue(count)), count)
        Next count

        Return tmp_string_array
    End Function

    Private Shared Function tipo_caricamento_competenze_usura2stringa(ByVal descrizione_caricamento As tipo_caricamento_competenze_usura) As String
        ' Each member needs a branch here. A member without one throws NotSupportedException,
        ' which also breaks the list builder and the parsers that call this method.
        If descrizione_caricamento = tipo_caricamento_competenze_usura.banca Then
            Return "da banca"
        ElseIf descrizione_caricamento = tipo_caricamento_competenze_usura.banca_enucleato Then
            Return "da banca senza competenze"
        ElseIf descrizione_caricamento = tipo_caricamento_competenze_usura.ricalcolo Then
            Return "da ricalcolo"
        ElseIf descrizione_caricamento = tipo_caricamento_competenze_usura.banca_modificato Then
            Return "da banca (mod.)"
        ElseIf descrizione_caricamento = tipo_caricamento_competenze_usura.banca_enucleato_modificato Then
            Return "da banca senza competenze (mod.)"
        ElseIf descrizione_caricamento = tipo_caricamento_competenze_usura.ricalcolo_modificato Then
            Return "da ricalcolo (mod.)"
        Else
            Throw New NotSupportedException("gestore_usura_datagrid.tipo_caricamento_competenze_usura2stringa(): Unknown tipo_caricamento type.")
        End If
    End Function

    Private Shared Function tipo_caricamento_competenze_usura_TryParse(ByVal instr As String, ByRef descrizione As tipo_caricamento_competenze_usura) As Boolean
        Dim tmp_array As Array
        Dim tmp_int As Integer
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_caricamento_competenze_usura))

        ' A numeric input is taken as a position. It succeeds only from 0 to the member count
        ' minus one: with six members, "5" succeeds, while "6" or "-1" returns False and leaves
        ' descrizione unchanged.
        If Integer.TryParse(instr, tmp_int) Then
            If tmp_int >= tmp_array.GetLowerBound(0) AndAlso tmp_int <= tmp_array.GetUpperBound(0) Then
                descrizione = CType(tmp_int, tipo_caricamento_competenze_usura)
                Return True
            Else
                Return False
            End If
        Else
            ' A text input matches either a member's identifier or its display text, ignoring
            ' case. Both forms of the same member give the same position. If nothing matches, the
            ' method returns False.
            count = 0
            For Each value In tmp_array
                If String.Compare(value.ToString, instr, True) = 0 OrElse String.Compare(tipo_caricamento_competenze_usura2stringa(value), instr, True) = 0 Then
                    descrizione = count
                    Return True
                End If
                count = count + 1
            Next value
            Return False
        End If
    End Function

    Public Shared Sub tipo_caricamento_competenze_aggiungi_item_manuali(ByRef l_controllo_tipo_caricamento_competenze As ComboBox, Optional ByVal index As Integer = -1)
        Dim count As Integer
        Dim tmp_array As Array

        ' Stripping the manual entries first keeps repeated calls from stacking duplicates.
        tipo_caricamento_competenze_rimuovi_item_manuali(l_controllo_tipo_caricamento_competenze)

        tmp_array = System.Enum.GetValues(GetType(tipo_caricamento_competenze_usura))

        ' Positions 0 to 2 are the fixed items, so only positions 3 onward are added. An index of
        ' -1 adds them all, an index of 4 adds only position 4, and an index from 0 to 2 adds
        ' nothing.
        For count = 3 To tmp_array.GetUpperBound(0)
            If index < 0 OrElse index = count Then
                ' The Integer count converts implicitly to the member with that numeric value
                ' before it is turned into text.
                l_controllo_tipo_caricamento_competenze.Items.Add(tipo_caricamento_competenze_usura2stringa(count))
            End If
        Next count
    End Sub

    Public Shared Sub tipo_caricamento_competenze_rimuovi_item_manuali(ByRef l_controllo_tipo_caricamento_competenze As ComboBox)
        ' Removes the last item until at most three remain. For example, six items means three
        ' removals, and a box with three or fewer items is left alone.
        While (l_controllo_tipo_caricamento_competenze.Items.Count - 1) > 2
            l_controllo_tipo_caricamento_competenze.Items.Remove(l_controllo_tipo_caricamento_competenze.Items(l_controllo_tipo_caricamento_competenze.Items.Count - 1))
        End While
    End Sub

    Public Shared Function tipo_caricamento_competenze_associa_indice(ByRef l_controllo_item As Object) As tipo_caricamento_competenze_usura
        Dim count As Integer = 0

        For Each value In System.Enum.GetValues(GetType(tipo_caricamento_competenze_usura))
            ' This is the same position lookup as for the loading types, so an item added by the
            ' manual-items method maps back to its own position.
            If String.Compare(tipo_caricamento_competenze_usura2stringa(value), CType(l_controllo_item, String), True) = 0 Then
                Return count
            Else
                count = count + 1
            End If
        Next value

        ' If nothing matches, the method falls back to banca.
        Return tipo_caricamento_competenze_usura.banca
    End Function

    '----------
    'tipo_formula_rettifiche_usura
    '----------
    Public Shared Function elenco_tipo_formula_rettifiche_usura() As Array
        Dim tmp_array As Array
        Dim tmp_string_array As System.Array
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_formula_rettifiche_usura))

        ' Each slot lines up with the member at the same position, as in the other list builders.
        tmp_string_array = Array.CreateInstance(GetType(String), tmp_array.GetUpperBound(0) + 1)

        For count = tmp_array.GetLowerBound(0) To tmp_array.GetUpperBound(0)
            tmp_string_array.SetValue(tipo_formula_rettifiche_usura2stringa(tmp_array.GetValue(count)), count)
        Next count

        Return tmp_string_array
    End Function

    Private Shared Function tipo_formula_rettifiche_usura2stringa(ByVal descrizione_caricamento As tipo_formula_rettifiche_usura) As String
        ' Each formula member must have a branch. Any other value throws NotSupportedException.
        If descrizione_caricamento = tipo_formula_rettifiche_usura.nessuna Then
            Return "nessuna"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.BdI_2002_CMS_Int Then
            Return "Banca d'Italia 2002 (CMS-Interessi)"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.BdI_2002_CMS_One Then
            Return "Banca d'Italia 2002 (CMS-Oneri)"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.Circ_2005 Then
            Return "Circolare 12/2005"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.BdI_2009 Then
            Return "Banca d'Italia 2009"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.TAEG Then
            Return "TAEG"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.BdI_2016 Then
            Return "Banca d'Italia 2016"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.Tempo_vigente Then
            Return "Banca d'Italia per tempo vigente"
        ElseIf descrizione_caricamento = tipo_formula_rettifiche_usura.Tempo_vigente_Cass_18 Then
            Return "Banca d'Italia Cass. SU 16303/18"
        Else
            Throw New NotSupportedException("gestore_usura_datagrid.tipo_riferimento_rettifiche_usura2stringa(): Unknown tipo_caricamento type.")
        End If
    End Function

    Private Shared Function tipo_formula_rettifiche_usura_TryParse(ByVal instr As String, ByRef descrizione As tipo_formula_rettifiche_usura) As Boolean
        Dim tmp_array As Array
        Dim tmp_int As Integer
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_formula_rettifiche_usura))

        ' Numbers are accepted only as valid positions; otherwise the method returns False.
        If Integer.TryParse(instr, tmp_int) Then
            If tmp_int >= tmp_array.GetLowerBound(0) AndAlso tmp_int <= tmp_array.GetUpperBound(0) Then
                descrizione = CType(tmp_int, tipo_formula_rettifiche_usura)
                Return True
            Else
                Return False
            End If
        Else
            ' Matches either the identifier or the label, ignoring case, and returns the position
            ' reached.
            count = 0
            For Each value In tmp_array
                If String.Compare(value.ToString, instr, True) = 0 OrElse String.Compare(tipo_formula_rettifiche_usura2stringa(value), instr, True) = 0 Then
                    descrizione = count
                    Return True
                End If
                count = count + 1
            Next value
            Return False
        End If
    End Function

    '----------
    'tipo_rettifica_competenze
    '----------
    Public Shared Function elenco_tipo_rettifica_competenze_usura() As Array
        Dim tmp_array As Array
        Dim tmp_string_array As System.Array
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_rettifica_competenze_usura))

        ' One string per member, in GetValues order.
        tmp_string_array = Array.CreateInstance(GetType(String), tmp_array.GetUpperBound(0) + 1)

        For count = tmp_array.GetLowerBound(0) To tmp_array.GetUpperBound(0)
            tmp_string_array.SetValue(tipo_rettifica_competenze_usura2stringa(tmp_array.GetValue(count)), count)
        Next count

        Return tmp_string_array
    End Function

    Private Shared Function tipo_rettifica_competenze_usura2stringa(ByVal descrizione_caricamento As tipo_rettifica_competenze_usura) As String
        ' Only these three members have texts. Adding a member without a branch makes the list
        ' builder and the parsers throw.
        If descrizione_caricamento = tipo_rettifica_competenze_usura.annulla_competenze Then
            Return "Annulla competenze"
        ElseIf descrizione_caricamento = tipo_rettifica_competenze_usura.riconduci_soglia Then
            Return "Riconduci a soglia"
        ElseIf descrizione_caricamento = tipo_rettifica_competenze_usura.manuale Then
            Return "Scelta manuale" 'in realtà questa è la stringa visualizzata nel combobox
        Else
            Throw New NotSupportedException("gestore_usura_datagrid.tipo_rettifica_competenze_usura2stringa(): Unknown tipo_caricamento type.")
        End If
    End Function

    Private Shared Function tipo_rettifica_competenze_usura_TryParse(ByVal instr As String, ByRef descrizione As tipo_rettifica_competenze_usura) As Boolean
        Dim tmp_array As Array
        Dim tmp_int As Integer
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_rettifica_competenze_usura))

        ' Any position of this enumeration is accepted, including the manual one.
        If Integer.TryParse(instr, tmp_int) Then
            If tmp_int >= tmp_array.GetLowerBound(0) AndAlso tmp_int <= tmp_array.GetUpperBound(0) Then
                descrizione = CType(tmp_int, tipo_rettifica_competenze_usura)
                Return True
            Else
                Return False
            End If
        Else
            ' Matches by identifier or label, without regard to case.
            count = 0
            For Each value In tmp_array
                If String.Compare(value.ToString, instr, True) = 0 OrElse String.Compare(tipo_rettifica_competenze_usura2stringa(value), instr, True) = 0 Then
                    descrizione = count
                    Return True
                End If
                count = count + 1
            Next value
            Return False
        End If
    End Function

    Private Shared Function tipo_rettifica_competenze_usura_TryParse_RESTRICTED(ByVal instr As String, ByRef descrizione As tipo_rettifica_competenze_usura) As Boolean
        Dim tmp_array As Array
        Dim tmp_int As Integer
        Dim count As Integer

        tmp_array = System.Enum.GetValues(GetType(tipo_rettifica_competenze_usura))

        If Integer.TryParse(instr, tmp_int) Then
            ' Only positions 0 and 1 are accepted here. A "2" or any larger number returns False.
            If tmp_int >= 0 AndAlso tmp_int <= 1 Then
                descrizione = CType(tmp_int, tipo_rettifica_competenze_usura)
                Return True
            Else
                Return False
            End If
        Else
            count = 0
            For Each value In tmp_array
                ' The scan stops after the first two members, so the manual member's identifier or
                ' label returns False.
                If count > 1 Then
                    Exit For
                End If
                If String.Compare(value.ToString, instr, True) = 0 OrElse String.Compare(tipo_rettifica_competenze_usura2stringa(value), instr, True) = 0 Then
                    descrizione = count
                    Return True
                End If
                count = count + 1
            Next value
            Return False
        End If
    End Function

    Public Shared Sub tipo_rettifica_competenze_usura_aggiungi_item_manuali(ByRef l_controllo_tipo_rettifica_competenze_usura As ComboBox, Optional ByVal index As Integer = -1)
        Dim count As Integer
        Dim tmp_array As Array

        ' Strips the manual entries first, so repeated calls do not duplicate items.
        tipo_rettifica_competenze_usura_rimuovi_item_manuali(l_controllo_tipo_rettifica_competenze_usura)

        tmp_array = System.Enum.GetValues(GetType(tipo_rettifica_competenze_usura))

        ' Here only positions 0 and 1 are fixed, and positions 2 onward are manual. An index of -1
        ' adds all of them, and an index of 0 or 1 adds nothing.
        For count = 2 To tmp_array.GetUpperBound(0)
            If index < 0 OrElse index = count Then
                l_controllo_tipo_rettifica_competenze_usura.Items.Add(tipo_rettifica_competenze_usura2stringa(count))
            End If
        Next count
    End Sub

    Public Shared Sub tipo_rettifica_competenze_usura_rimuovi_item_manuali(ByRef l_controllo_tipo_rettifica_competenze_usura As ComboBox)
        ' Removes the last item until at most two remain.
        While (l_controllo_tipo_rettifica_competenze_usura.Items.Count - 1) > 1
            l_controllo_tipo_rettifica_competenze_usura.Items.Remove(l_controllo_tipo_rettifica_competenze_usura.Items(l_controllo_tipo_rettifica_competenze_usura.Items.Count - 1))
        End While
    End Sub

    Public Shared Function tipo_rettifica_competenze_usura_associa_indice(ByRef l_controllo_item As Object) As tipo_rettifica_competenze_usura
        Dim count As Integer = 0

        For Each value In System.Enum.GetValues(GetType(tipo_rettifica_competenze_usura))
            ' The combo item cast to a string is compared with each label, ignoring case. The
            ' position of the first match is returned.
            If String.Compare(tipo_rettifica_competenze_usura2stringa(value), CType(l_controllo_item, String), True) = 0 Then
                Return count
            Else
                count = count + 1
            End If
        Next value

        ' An unmatched item falls back to annulla_competenze.
        Return tipo_rettifica_competenze_usura.annulla_competenze
    End Function

    '--------------------
    'file_I/O
    '--------------------
    Public Function [Save](ByVal dialog As SaveFileDialog, Optional ByRef DlgResult As DialogResult = CType(-1, DialogResult)) As Boolean
        ' The writer starts as Nothing so the Catch can tell whether a file was opened before the
        ' failure.
        Dim tmp_stream As StreamWriter = Nothing
        Dim tmp_text As String
        Dim column As DataGridViewColumn
        Dim row As DataGridViewRow
        Dim cells As DataGridViewCell

        ' The first filter entry is the text-file one, and FilterIndex is 1-based, so it is
        ' preselected. The file name is cleared so no earlier name is suggested.
        dialog.Filter = "File di testo (*.txt)|*.txt|Tutti i file (*.*)|*.*"
        dialog.FilterIndex = 1
        dialog.RestoreDirectory = True
        dialog.FileName = ""

        Try
            ' The dialog result also goes back through the ByRef argument. A cancel returns True
            ' without writing, so a caller tells cancel from success by DlgResult, not by the
            ' return value.
            DlgResult = dialog.ShowDialog()
            If DlgResult = DialogResult.OK Then
                ' Passing False overwrites any existing file instead of appending.
                tmp_stream = My.Computer.FileSystem.OpenTextFileWriter(dialog.FileName, False)
            Else
                Return True
            End If

            tmp_text = ""
            For Each column In Me.m_usura_DataGrid.Columns
                ' Each header is followed by a tab, so the line ends with a trailing tab. A header
                ' cell with no value throws here, which sends control to the Catch and makes the
                ' method return False.
                tmp_text = tmp_text & column.HeaderCell.Value.ToString & ControlChars.Tab
            Next column
            ' Line breaks inside multi-line header texts become spaces, so the header stays on one
            ' line of the file.
            tmp_text = tmp_text.Replace(ControlChars.CrLf, " ")
            tmp_stream.WriteLine(tmp_text)

            For Each row In Me.m_usura_DataGrid.Rows
                tmp_text = ""
                For Each cells In row.Cells
                    ' The formatted value is used, so the file holds the text as the grid displays
                    ' it rather than the underlying cell value.
                    tmp_text = tmp_text & cells.FormattedValue.ToString & ControlChars.Tab
                Next cells

                tmp_text = tmp_text.Replace(ControlChars.CrLf, " ")
                ' A row whose text is only tabs, meaning every cell formatted to empty, is
                ' skipped. A blank new-entry row is one example.
                If Not String.IsNullOrEmpty(tmp_text.Trim(ControlChars.Tab)) Then
                    tmp_stream.WriteLine(tmp_text)
                End If
            Next row
        Catch ex As Exception
            ' On any failure, the file is closed if it was opened and the method returns False.
            ' Lines already written stay in the file.
            If Not IsNothing(tmp_stream) Then tmp_stream.Close()
            Return False
        End Try

        ' Closing flushes the buffered lines to disk.
        tmp_stream.Close()

        Return True
    End Function

End Class
