' General helpers for the program's Windows Forms code. They fill start-up tables that rank
' operations and choose which date makes each operation type available, and they parse booleans
' and dates. They build the names used in headings, keep DataGridView row heights fitted, print
' grids and copy grids into other grids or tab-separated files. They also truncate scaled amounts,
' find free file names, open files with the system viewer, show the wait cursor and check the
' licence. The module keeps three pieces of state: the cursor restored after a wait, and the
' printer and page settings returned by the last confirmed print dialog, which PrintDataGrid
' reuses on its next call. PrintDataGrid, AppendDatagrid and AppendDatagridToFile wrap their work
' between Abilita_cursore_attesa and Ripristina_cursore.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Environment
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports CGPrinter
Module funzioni_generali

    ''' <summary>
    ''' True under Mono, whose Windows Forms behave otherwise than .NET's where the code says so.
    ''' </summary>
    Public ReadOnly SU_MONO As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    ''' <summary>
    ''' Cursor that Ripristina_cursore puts back on every open form; Abilita_cursore_attesa always
    ''' stores Cursors.Default here, so a restore never returns a form's own earlier cursor.
    ''' </summary>
    Private GLOBAL_PREV_CURSOR As Cursor
    ''' <summary>
    ''' Printer settings from the last print dialog confirmed in PrintDataGrid; Nothing until then,
    ''' and applied to the next print job once set.
    ''' </summary>
    Private SAVEDPRINTSETTINGS As PrinterSettings = Nothing
    ''' <summary>
    ''' Page settings saved together with SAVEDPRINTSETTINGS; PrintDataGrid also sets their
    ''' landscape flag and paper size back after a call that forced them, so forced values are not
    ''' carried over to the next table.
    ''' </summary>
    Private SAVEDPAGESETTINGS As PageSettings = Nothing

    ''' <summary>
    ''' Fills the two order-factor tables for 201 year slots (i from 0 to 200, shifted by
    ''' ANNO_OFFSET) and four sub-slots j; the Long literals keep every product in 64-bit
    ''' arithmetic.
    ''' </summary>
    Public Sub Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Dim i, j As Integer
        'lookup table per cacolare valore dell'ordine
        'dell'operazione data una data finale ed una iniziale,
        ' più 6 cifre decimali di ordine 
        'https://it.wikipedia.org/wiki/ISO_8601#Data
        ' va in 1000'000 minuti; le cifre decimali previste 
        'per l'ordine richiedono 6 cifre, cioè 1'000'000
        'conseguentemente. in totale 8 byte a 64 bit = 8 cubyte soltanto...
        FATTORE_ORDINE_OPERAZIONE_LUT = 1000000
        ' The loop bounds must match the tables' declared sizes, at least 201 by 4, or the
        ' assignments throw IndexOutOfRangeException.
        For i = 0 To 200
            For j = 0 To 3
                ' Worked example: i = 5, j = 2 gives FATTORE_ORDINE_FINALE_LUT = 30,000,000 + (5 +
                ' ANNO_OFFSET) × 100,000,000 and FATTORE_ORDINE_INIZIALE_LUT = 30 + (5 +
                ' ANNO_OFFSET) × 100, so each final entry is exactly the initial entry times
                ' 1,000,000, the factor stored in FATTORE_ORDINE_OPERAZIONE_LUT.
                FATTORE_ORDINE_FINALE_LUT(i, j) = (j + 1) * 10000000L + (i + ANNO_OFFSET) * 100000000L
                FATTORE_ORDINE_INIZIALE_LUT(i, j) = (j + 1) * 10L + (i + ANNO_OFFSET) * 100L
            Next
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds PARAMETRI_DATA_DISPONIBILE, which tells for each operation type whether
    ''' availability follows the value date (data_valuta) or the operation date (data_operazione); a
    ''' passed account is first marked not up to date so its lines are recalculated against the new
    ''' table.
    ''' </summary>
    Public Sub Inizializza_PARAMETRI_DATA_DISPONIBILE(Optional ByRef l_conto As dati_conto = Nothing) 'il paramtro serve a forzare il ricalcolo di tutte le linee

        Dim l_enum As Array
        Dim l_tipo_operazione As tipo_operazione

        If Not IsNothing(l_conto) Then
            l_conto.ForzaNonAggiornato()
        End If
        l_enum = System.Enum.GetValues(GetType(tipo_operazione))
        ' GetUpperBound(0) of the values array is the member count minus one, so the array gets
        ' one slot per member; since slots are indexed by each member's value, the enum's values
        ' must run from zero without gaps.
        ReDim PARAMETRI_DATA_DISPONIBILE(l_enum.GetUpperBound(0))

        ' Each member is compared with every case; a member with no matching line keeps the
        ' default value the fresh ReDim gave it. Ten of the listed types map to data_valuta and
        ' the rest to data_operazione.
        For Each l_tipo_operazione In l_enum
            If l_tipo_operazione = tipo_operazione.generica_data_valuta Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.generica_data_operazione Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.generica_da_scalare Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.rettifica_interessi_banca Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.rettifica_CMS_banca Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.accredito_competenze Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.versamento_assegni Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.versamento_assegni_stessa_banca Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.versamento_assegno_circolari Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.versamento_contanti Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.storno_avere Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.versamento_assegni_valori_terzi Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.disponibilità_presentazione_effetti Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.presentazione_effetti Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.bonifico_entrata Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.effetti_maturati Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.assegno_pagato Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_valuta
            If l_tipo_operazione = tipo_operazione.estinzione_anticipo Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.valori_diversi Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.passaggio_sofferenza Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.sconto_avere Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.giroconto_avere Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.saldo_iniziale_attivo Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.addebito Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.bonifico_uscita Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.addebito_competenze Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.prelevamento_sportello Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.saldo_iniziale Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.giroconto_dare Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.imposta_bollo Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.canone_internet_banking Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.emissione_assegno Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.disposizione_favore_terzi Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.commissioni Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.spese_trimestrali Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.effetti_insoluti Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.assegno_impagato Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.prelievo_assegno_interno Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.effetti_ritirati Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.carta_credito Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.storno_dare Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.CMS Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.competenze_conto_accessorio Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
            If l_tipo_operazione = tipo_operazione.altre_spese Then PARAMETRI_DATA_DISPONIBILE(l_tipo_operazione) = tipo_data_disponibilità.data_operazione
        Next

    End Sub

    ''' <summary>
    ''' Tries three readings in turn: Boolean.TryParse (True/False in any case), then Integer, then
    ''' Double, where zero gives False and any other number True. Examples: "1" gives True, "0"
    ''' gives False, "0.0" fails as Integer and gives False through Double, "yes" makes the function
    ''' return False. valore is written only when the function returns True, so on failure the
    ''' caller's variable keeps its previous value.
    ''' </summary>
    Public Function Boolean_TryParse(l_string As String, ByRef valore As Boolean) As Boolean
        'v. http://www.dotnetperls.com/boolean-tryparse
        'necessaria in quanto Boolean.Parse("1") --> Boolean.Parse cannot parse...

        Dim l_bool As Boolean
        Dim l_boolint As Integer
        Dim l_booldbl As Double

        If Boolean.TryParse(l_string, l_bool) Then
            valore = l_bool
            Return True
        Else
            If Integer.TryParse(l_string, l_boolint) Then
                If l_boolint = 0 Then
                    valore = False
                Else
                    valore = True
                End If
                Return True
            Else
                If Double.TryParse(l_string, l_booldbl) Then
                    If l_booldbl = 0.0 Then
                        valore = False
                    Else
                        valore = True
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Attaches a new ToolTip to ctrl. Setting AutomaticDelay first matters: from 200 it derives
    ''' AutoPopDelay 2000 ms (ten times), InitialDelay 200 ms and ReshowDelay 40 ms (one fifth), and
    ''' the following lines then raise AutoPopDelay to 5000 ms and set InitialDelay to 200 ms,
    ''' leaving ReshowDelay at 40 ms.
    ''' </summary>
    Public Sub SetNotaTooltip(ctrl As Control)
        Dim l_ToolTip As New ToolTip

        'v. http://www.vbforums.com/showthread.php?280537-RESOLVED-Changing-the-delay-time-for-tooltip
        l_tooltip.AutomaticDelay = 200
        l_Tooltip.AutoPopDelay = 5000
        l_Tooltip.InitialDelay = 200
        l_Tooltip.UseAnimation = True

        l_ToolTip.SetToolTip(ctrl, "Doppio click per editare le annotazioni del conto")


    End Sub

    ''' <summary>
    ''' Sends a notice either into the grid or into a message box, as chosen by
    ''' ABILITA_NOTIFICHE_INSERIMENTO. loc_said is ByRef so a caller can pass the same variable
    ''' through a loop: once the user answers No to a box carrying messaggio_addizionale it becomes
    ''' True, and later boxes for that variable are skipped.
    ''' </summary>
    Public Sub GestisciNotifiche(datagrid As DataGridView,
                                   row As Integer,
                                   messaggio As String,
                                   stile As MsgBoxStyle,
                                   caption As String,
                                   Optional messaggio_addizionale As String = "",
                                   Optional ByRef loc_said As Boolean = False)

        'visualizza la notifica sotto forma di msgbox o inserendo nel datagrid
        'in base alla scelta impostata nelle impostazioni
        '28/03/2012 parametri semaforici aggiunti : vedi blocco di codice più avanti


        If ABILITA_NOTIFICHE_INSERIMENTO = False Then
            ' Grid mode stores the text on the bound row object at index row, which must be a
            ' valid list index; loc_said plays no part here. Only these three row types are
            ' accepted, and any other DataSource, Nothing included, throws NotSupportedException.
            If TypeOf datagrid.DataSource Is MyBindingList(Of riga_movimenti) Then
                Dim list = DirectCast(datagrid.DataSource, MyBindingList(Of riga_movimenti))
                Dim r = list(row)
                r.messaggio = messaggio
            ElseIf TypeOf datagrid.DataSource Is MyBindingList(Of riga_scalare) Then
                Dim list = DirectCast(datagrid.DataSource, MyBindingList(Of riga_scalare))
                Dim r = list(row)
                r.messaggio = messaggio
            ElseIf TypeOf datagrid.DataSource Is MyBindingList(Of riga_condizioni_competenza) Then
                Dim list = DirectCast(datagrid.DataSource, MyBindingList(Of riga_condizioni_competenza))
                Dim r = list(row)
                r.messaggio = messaggio
            Else
                Throw New NotSupportedException("GestisciNotifiche(): type of DataGrid not supported.")
            End If

            datagrid.Refresh() 'bisogna fare il refresh sennò il messaggio si vede solo quando si da il focus alla finestra...


        Else
            If Not loc_said Then
                ' Without extra text the box has OK only; with extra text it becomes Yes/No, and
                ' only a No answer silences later calls that share loc_said.
                If String.IsNullOrEmpty(messaggio_addizionale) Then
                    MsgBox(messaggio, MsgBoxStyle.OkOnly + stile + MsgBoxStyle.DefaultButton1, caption)
                Else
                    If MsgBox(messaggio & vbCrLf & vbCrLf & messaggio_addizionale, MsgBoxStyle.YesNo + stile + MsgBoxStyle.DefaultButton1, caption) = MsgBoxResult.No Then
                        loc_said = True
                    End If
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Returns the current file name for headings, or "nuovo progetto" when there is no name or the
    ''' whole name reads as a hexadecimal number such as "A1F0" or "123". With commas the result is
    ''' wrapped as " (name)" with a leading space, ready to append to a title.
    ''' </summary>
    Public Function CalcolaNomeIntestazione(Optional commas As Boolean = True) As String

        Dim tmp As String
        Dim l_val As ULong

        ' A hexadecimal name longer than 16 digits overflows ULong, so TryParse fails and that
        ' name is shown as it is.
        If String.IsNullOrEmpty(NOME_FILE_CORRENTE) OrElse ULong.TryParse(NOME_FILE_CORRENTE, NumberStyles.HexNumber, CultureInfo.InvariantCulture, l_val) Then
            'nome default file
            tmp = "nuovo progetto"
        Else
            tmp = NOME_FILE_CORRENTE
        End If

        If commas Then
            tmp = " (" & tmp & ")"
        End If

        Return tmp

    End Function


    ''' <summary>
    ''' Prefers the account's name for printouts; a missing account, an empty name or "&lt;non
    ''' assegnato&gt;" in any letter case falls back to the project name from
    ''' CalcolaNomeIntestazione, fetched without parentheses so the wrapping below is applied once.
    ''' Example: account "Cassa" with commas gives " (Cassa)".
    ''' </summary>
    Public Function CalcolaNomeStampa(ByVal conto As dati_conto, Optional commas As Boolean = True) As String

        Dim tmp As String

        If Not IsNothing(conto) _
            AndAlso Not String.IsNullOrEmpty(conto.nome) _
            AndAlso Not String.Compare("<non assegnato>", conto.nome, True) = 0 Then
            tmp = conto.nome
        Else
            tmp = CalcolaNomeIntestazione(False)
        End If

        If commas Then
            tmp = " (" & tmp & ")"
        End If

        Return tmp


    End Function


    ''' <summary>
    ''' With InitHandlers the grid gets handlers that refit row heights after a column width change
    ''' and at the end of a vertical scroll; without it, the displayed rows are refitted and the
    ''' selection is cleared.
    ''' </summary>
    Public Sub RefreshDatagrids(ByVal ctrl As System.Windows.Forms.DataGridView, Optional InitHandlers As Boolean = False)
        'per evitare il problema del non corretto ridimensionamento
        'delle righe a causa dall'auto fit della dimensione delle colonne 
        'v. http://www.codeproject.com/Articles/38895/Crashing-the-DataGridView -> sembra risolvere il problema
        'a costo della reimpostazione dopo l'inizializzazione...

        If InitHandlers Then
            ' Removing before adding leaves one subscription however often initialisation runs,
            ' because removing a handler that is not attached does nothing.
            RemoveHandler ctrl.ColumnWidthChanged, AddressOf ColumnWidth_Changed
            AddHandler ctrl.ColumnWidthChanged, AddressOf ColumnWidth_Changed

            For Each inner_ctrl In ctrl.Controls

                If TypeOf inner_ctrl Is VScrollBar Then
                    Dim MyScroll = DirectCast(inner_ctrl, VScrollBar)
                    RemoveHandler MyScroll.Scroll, AddressOf vScrollBar_Scroll
                    AddHandler MyScroll.Scroll, AddressOf vScrollBar_Scroll
                End If

            Next


        Else
            ' DisplayedCells limits the work to visible rows; rows scrolled into view later are
            ' refitted by vScrollBar_Scroll once the handlers are hooked.
            ctrl.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

            'toglie ogni selezione da tutte le celle dopo il refresh
            For Each cell As DataGridViewCell In ctrl.SelectedCells
                cell.Selected = False
            Next

        End If


    End Sub


    ''' <summary>
    ''' Applies the same two modes to every DataGridView below ParentCtrl at any depth. Non-grid
    ''' controls with children are searched recursively, but a grid's own child controls are not
    ''' searched for further grids. Passing a variable typed as DataGridView selects the overload
    ''' above, because overload resolution prefers the more specific parameter type.
    ''' </summary>
    Public Sub RefreshDatagrids(ByVal ParentCtrl As Control, Optional InitHandlers As Boolean = False)
        'per evitare il problema del non corretto ridimensionamento
        'delle righe a causa dall'auto fit della dimensione delle colonne 
        'v. http://www.codeproject.com/Articles/38895/Crashing-the-DataGridView -> sembra risolvere il problema
        'a costo della reimpostazione dopo l'inizializzazione...

        Dim ctrl As Control
        Dim inner_ctrl

        For Each ctrl In ParentCtrl.Controls

            ' Only a VScrollBar that is a direct child of the grid is hooked; it is the grid's own
            ' vertical scroll bar.
            If TypeOf ctrl Is DataGridView Then
                Dim datagrid = DirectCast(ctrl, datagridview)
                If InitHandlers Then
                    RemoveHandler datagrid.ColumnWidthChanged, AddressOf ColumnWidth_Changed
                    AddHandler datagrid.ColumnWidthChanged, AddressOf ColumnWidth_Changed

                    For Each inner_ctrl In datagrid.Controls

                        If TypeOf inner_ctrl Is VScrollBar Then
                            Dim MyScroll = DirectCast(inner_ctrl, VScrollBar)
                            RemoveHandler MyScroll.Scroll, AddressOf vScrollBar_Scroll
                            AddHandler MyScroll.Scroll, AddressOf vScrollBar_Scroll
                        End If

                    Next


                Else
                    datagrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

                    'toglie ogni selezione da tutte le celle dopo il refresh
                    For Each cell As DataGridViewCell In datagrid.SelectedCells
                        cell.Selected = False
                    Next
                End If
            ElseIf ctrl.HasChildren Then
                'iterazione ricorsiva - se il controllo ha figli
                'si richiama ricorsivamente la procedura 
                'per processare i figli
                RefreshDatagrids(ctrl, InitHandlers)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Refits the row heights of the scroll bar's parent grid only when scrolling ends (EndScroll),
    ''' not on every intermediate scroll event. On Error Resume Next turns a sender that is not a
    ''' VScrollBar, or a parent that is not a grid, into a call with no effect instead of an
    ''' exception.
    ''' </summary>
    Private Sub vScrollBar_Scroll(sender As Object, e As ScrollEventArgs)
        If e.Type = ScrollEventType.EndScroll Then
            On Error Resume Next
            Dim MyScroll = TryCast(sender, System.Windows.Forms.VScrollBar)

            Dim datagridview As DataGridView = TryCast(MyScroll.Parent, DataGridView)
            'v. http://www.codeproject.com/Articles/38895/Crashing-the-DataGridView -> sembra risolvere il problema
            'a costo della reimpostazione dopo l'inizializzazione...
            datagridview.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

        End If
    End Sub

    ''' <summary>
    ''' Same refit after any column width change in a hooked grid; a sender that is not a grid, or
    ''' any other error, is swallowed by On Error Resume Next.
    ''' </summary>
    Private Sub ColumnWidth_Changed(sender As Object, e As DataGridViewColumnEventArgs)
        On Error Resume Next
        Dim datagridview As DataGridView = TryCast(sender, DataGridView)
        'v. http://www.codeproject.com/Articles/38895/Crashing-the-DataGridView -> sembra risolvere il problema
        'a costo della reimpostazione dopo l'inizializzazione...
        datagridview.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)

    End Sub

    ''' <summary>
    ''' Prints l_datagrid through DGVPrinter and tries to make all its columns fit. Steps: printer
    ''' and layout set-up, reuse of the settings saved by the last confirmed dialog, an optional
    ''' switch to landscape, an optional loop that enlarges a custom paper size until the printer
    ''' reports that the columns fit, and finally the print dialog. A missing or row-less grid
    ''' prints nothing.
    ''' </summary>
    Public Sub PrintDataGrid(l_datagrid As datagridview,
                             l_title As String,
                             Optional l_subtitle As String = "",
                             Optional l_conto As dati_conto = Nothing,
                             Optional viewDialog As Boolean = True)

        Dim l_printer As DGVPrinter
        Dim l_int As Integer
        Dim l_totalwidth, l_totalheight As Integer '(in punti...)
        Dim log_multiline_column_header_found As Boolean
        Dim log_columnsettingschanged, log_landscapesettingschanged As Boolean
        Dim l_ans As MsgBoxResult
        Dim l_prevpapersize As PageSettings
        Dim l_i_A3_ratio As Integer

        If IsNothing(l_datagrid) OrElse l_datagrid.Rows.Count <= 0 Then Exit Sub
        l_printer = New DGVPrinter
        ' --- setup the printer -- 
        'imposta l'orientamento della carta a Portrait e detecta se è PDF printer

        '''sDEFAULTPAPERSIZE---> A4 Portrait
        Static sDefaultPaperSize As PaperSize = New PaperSize(l_printer.printDocument.DefaultPageSettings.PaperSize.PaperName,
                                                 l_printer.printDocument.DefaultPageSettings.PaperSize.Width,
                                                 l_printer.printDocument.DefaultPageSettings.PaperSize.Height)

        ' These Static locals are initialised on the first call only and then live for the whole
        ' run, so the default paper and orientation, and the landscape answer, are shared by every
        ' table printed.
        Static sDefaultPageLandscapeSetting As Boolean = l_printer.printDocument.DefaultPageSettings.Landscape
        ' Becomes True only on a Yes answer; from then on landscape is forced without asking
        ' whenever the condition below holds, while a No leaves it False so the question comes
        ' back next time.
        Static sAlreadyAskedLandscapeQuestion As Boolean = False

        ' Every installed printer whose name contains "PDF" in any letter case is selected in
        ' turn, so the last such entry in the list wins; with none, the default printer stays, and
        ' SAVEDPRINTSETTINGS replaces either choice a few lines below when present.
        For Each l_mystring As String In PrinterSettings.InstalledPrinters
            If InStr(l_mystring, "PDF", vbTextCompare) > 0 Then
                l_printer.PrinterName = l_mystring
                l_printer.printDocument.PrinterSettings.PrinterName = l_mystring
            End If
        Next
        ' Margins are in hundredths of an inch: half an inch left, right and bottom, three
        ' quarters at the top.
        l_printer.PrintMargins = New Margins(50, 50, 75, 50)

        ' The title has two lines: the given title, then the account or project name from
        ' CalcolaNomeStampa without parentheses.
        l_printer.Title = l_title & vbCrLf & CalcolaNomeStampa(l_conto, False)
        l_printer.printDocument.DocumentName = l_title 'titolo del documento nella row per l_stampante selection....


        l_printer.TitleFont = New Font(l_datagrid.Font.FontFamily.Name, 14)
        l_printer.TitleSpacing = 15
        l_printer.TitleAlignment = StringAlignment.Near
        l_printer.SubTitle = l_subtitle
        l_printer.SubTitleFormatFlags = StringFormatFlags.LineLimit Or StringFormatFlags.NoClip
        l_printer.PageNumbers = True
        l_printer.PageNumberInHeader = False
        l_printer.PageNumberAlignment = StringAlignment.Far
        l_printer.PorportionalColumns = False
        l_printer.TableAlignment = DGVPrinter.Alignment.Center
        l_printer.Footer = My.Application.Info.Title & " " & String.Format("{0,1:G}.{1,1:G}.{2,1:G}.{3,1:G}",
                                                             My.Application.Info.Version.Major,
                                                             My.Application.Info.Version.Minor,
                                                             My.Application.Info.Version.Build,
                                                             My.Application.Info.Version.Revision)
        l_printer.FooterAlignment = StringAlignment.Center
        l_printer.FooterFont = New Font(l_datagrid.Font.FontFamily.Name, 10)
        l_printer.FooterSpacing = 0
        l_printer.ColumnWidth = DGVPrinter.ColumnWidthSetting.CellWidth
        l_printer.RowHeight = DGVPrinter.RowHeightSetting.CellHeight
        l_printer.MaxCellWidth = 250
        l_printer.HeaderCellAlignment = StringAlignment.Near
        l_printer.HeaderCellFormatFlags = StringFormatFlags.NoClip

        If Not String.IsNullOrEmpty(l_subtitle) Then
            l_printer.SubTitleFont = New Font(l_datagrid.Font.FontFamily.Name, 12)
            l_printer.SubTitleSpacing = 15
            l_printer.SubTitleAlignment = StringAlignment.Near
        End If

        ' The settings saved by the last confirmed dialog are applied again; saved page settings
        ' also become the new static defaults, so a landscape or paper choice of the user is what
        ' later calls restore to.
        If Not IsNothing(SAVEDPRINTSETTINGS) Then l_printer.printDocument.PrinterSettings = SAVEDPRINTSETTINGS
        If Not IsNothing(SAVEDPAGESETTINGS) Then
            l_printer.printDocument.DefaultPageSettings = SAVEDPAGESETTINGS
            'NB: RISETTA IL FATTO CHE DEVE ESISTERE UNA SOLA QUESTIONE LANDSCAPE PER L'INTERA APPLICAZIONE
            sDefaultPageLandscapeSetting = SAVEDPAGESETTINGS.Landscape
            sDefaultPaperSize = New PaperSize(SAVEDPAGESETTINGS.PaperSize.PaperName,
                                                  SAVEDPAGESETTINGS.PaperSize.Width,
                                                  SAVEDPAGESETTINGS.PaperSize.Height)
        End If


        ' Table extent in pixels, summed over all columns and all rows; used only to compare width
        ' with height when deciding on landscape.
        l_totalwidth = 0
        For Each col As DataGridViewColumn In l_datagrid.Columns
            l_totalwidth += col.Width
        Next
        l_totalheight = 0
        For Each r As DataGridViewRow In l_datagrid.Rows
            l_totalheight += r.Height
        Next

        log_columnsettingschanged = False
        log_landscapesettingschanged = False
        log_multiline_column_header_found = False 'no multilines column found
        'procedura di ottimizzazione della formattazione del testo

        Abilita_cursore_attesa()
        'per prima cosa vediamo se occorre forzare la matrice in horizontal in modo da fittarla su un unico fg A4
        If Not l_printer.printDocument.DefaultPageSettings.Landscape Then
            'lunghezza tabella orientata verticale
            l_int = l_printer.GetTotalColumnsWidth(l_datagrid, log_multiline_column_header_found)
            ' Landscape is proposed only on a portrait page where GetTotalColumnsWidth has set
            ' log_multiline_column_header_found and the table is either wider than tall or has at
            ' least MINIMO_COLONNE_LANDSCAPE columns; the wait cursor is lifted while the question
            ' is on screen.
            If log_multiline_column_header_found _
                    And
                    (l_totalwidth > l_totalheight _
                     Or
                     l_datagrid.Columns.Count >= MINIMO_COLONNE_LANDSCAPE) Then 'possibile miglioramento dei settings
                If Not sAlreadyAskedLandscapeQuestion Then
                    Ripristina_cursore()
                    Dim l_MSG As String
                    ' The wording follows the reason: a table wider than tall fits better, a
                    ' taller one with many columns gets larger print.
                    If l_totalwidth > l_totalheight Then
                        l_MSG = "Vuoi abilitare la stampa delle tabelle in formato orizzontale per migliorare la formattazione?"
                    Else
                        l_MSG = "Vuoi abilitare la stampa delle tabelle in formato orizzontale per aumentare la dimensione dei caratteri stampati?"
                    End If
                    If MsgBox(l_MSG, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Yes Then
                        sAlreadyAskedLandscapeQuestion = True
                    End If
                    Abilita_cursore_attesa()
                End If

                If sAlreadyAskedLandscapeQuestion Then
                    ' Recorded so the landscape forced here is set back in SAVEDPAGESETTINGS after
                    ' printing.
                    l_printer.printDocument.DefaultPageSettings.Landscape = True
                    log_landscapesettingschanged = True
                End If

            End If
        End If

        ' Measures again on the landscape page, whether it was already the setting or was just
        ' forced, so l_int and the flag describe the page that will be used.
        If l_printer.printDocument.DefaultPageSettings.Landscape Then
            l_int = l_printer.GetTotalColumnsWidth(l_datagrid, log_multiline_column_header_found)
        End If

        ' The flag is treated as meaning the columns still do not fit. Yes keeps it and enters the
        ' enlargement loop, No clears it and prints at the current size, and Cancel leaves with
        ' the cursor already restored and nothing printed.
        If log_multiline_column_header_found Then 'possibile miglioramento dei settings

            Ripristina_cursore()
            l_ans = MsgBox("Non è possibile stampare tutte le colonne della tabella in un unico foglio A4." & vbCrLf & vbCrLf _
                           & "Scegliere 'Si' per aumentare le dimensioni di stampa e far rientrare tutte le colonne in un unico foglio " _
                           & "(in tal caso bisogna stampare PRIMA SU FILE con una stampante PDF e poi su carta A4 con le funzioni di " _
                           & "stampa PDF del tipo 'Riduci all'area di stampa' ovvero 'Riduci pagine di dimensioni eccessive')." & vbCrLf & vbCrLf _
                           & "Scegliere 'No' per stampare comunque su foglio A4 nel formato originale." & vbCrLf & vbCrLf _
                           & "Scegliere 'Annulla' per annullare la stampa.", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, MSG0x0000)
            If l_ans = MsgBoxResult.No Then
                log_multiline_column_header_found = False
            ElseIf l_ans = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            'a questo punto, se log_multiline_column_header_found è false c'è l'opzione disabilitata; se invece è rimasta vera, allora
            'bisogna ricalcolare le misure in pt della larghezza della tabella cercando di fittarla in A4
            Abilita_cursore_attesa()
        End If

        l_i_A3_ratio = 0
        ' A clone of the page settings is kept so that a failure inside the loop can put them back
        ' unchanged.
        l_prevpapersize = CType(l_printer.printDocument.DefaultPageSettings.Clone, PageSettings)
        Try
            Do While log_multiline_column_header_found
                'bisogna aumentare l'ingombro
                Dim larghezza_pax As Integer 'larghezza dell'intera tabella in pt..
                ' Needed paper width: measured table width plus 10, plus 50 more on each pass,
                ' plus on each side the larger of margin and printer hard margin. Example: l_int =
                ' 1000 on the first pass with both margins at 50 gives 1000 + 0 + 10 + 50 + 50 =
                ' 1110.
                larghezza_pax = l_int + 50 * l_i_A3_ratio + 10 'larghenza della tabella in punti (più margini destro e sinistro)
                larghezza_pax += Math.Max(l_printer.printDocument.DefaultPageSettings.Margins.Left,
                                          CInt(l_printer.printDocument.DefaultPageSettings.HardMarginX))
                larghezza_pax += Math.Max(l_printer.printDocument.DefaultPageSettings.Margins.Right,
                                          CInt(l_printer.printDocument.DefaultPageSettings.HardMarginX))

                'rescalare il fogio di stampa nelle impostazioni della stampante
                'v. http://www.dotnetperls.com/add-list to get the pageSize such as A3, A4,.. with the right dimension
                'in fact, default setting are ALLWAYS as height x width of a portrait orientation of the page
                'so these data must be analysed with landscape orientation taken into account
                Dim locpaper As PaperSize
                ' PaperSize is always held as portrait, so in portrait larghezza_pax becomes the
                ' width and the height grows in proportion, while in landscape larghezza_pax
                ' becomes the stored height and the width grows. Example: a portrait A4 sheet of
                ' 827 × 1169 hundredths of an inch with larghezza_pax 1110 gets height CInt(1169 ×
                ' 1110 / 827) = 1569.
                If Not l_printer.printDocument.DefaultPageSettings.Landscape _
                                Then
                    locpaper = New PaperSize(PaperKind.Custom.ToString,
                                           larghezza_pax,
                                           CInt(l_printer.printDocument.DefaultPageSettings.PaperSize.Height *
                                           (larghezza_pax / l_printer.printDocument.DefaultPageSettings.PaperSize.Width))
                                           )
                Else
                    locpaper = New PaperSize(PaperKind.Custom.ToString,
                                   CInt(l_printer.printDocument.DefaultPageSettings.PaperSize.Width *
                                   (larghezza_pax / l_printer.printDocument.DefaultPageSettings.PaperSize.Height)),
                                   larghezza_pax
                                   )
                End If
                log_columnsettingschanged = True
                l_printer.printDocument.DefaultPageSettings.PaperSize = locpaper
                ' Remeasures on the enlarged paper; the loop repeats, 50 wider each pass, until
                ' the flag comes back False.
                l_int = l_printer.GetTotalColumnsWidth(l_datagrid, log_multiline_column_header_found)
                l_i_A3_ratio += 1

                locpaper = Nothing
            Loop
        Catch ex As Exception
            'in caso di qualsiasi errore en passant, ripristina le impstazioni precedenti e esce senza interrompere il funzionamento del programma
            'v. inserimento di tutti i sottoconti
            log_columnsettingschanged = False
            ' Clearing log_columnsettingschanged also skips the paper-size reset of
            ' SAVEDPAGESETTINGS after printing.
            l_printer.printDocument.DefaultPageSettings = l_prevpapersize
        End Try

        Ripristina_cursore()

        ' With viewDialog the user must confirm the print dialog, and only then are the chosen
        ' settings saved for the next call; without it the job runs through PrintPreviewNoDisplay
        ' at once and nothing is saved.
        If (viewDialog AndAlso DialogResult.OK = l_printer.DisplayPrintDialog()) OrElse Not viewDialog Then
            'printdialog ok
            If viewDialog Then
                l_printer.PrintPreviewNoDisplay(l_datagrid)
                SAVEDPRINTSETTINGS = l_printer.PrintSettings
                SAVEDPAGESETTINGS = l_printer.PageSettings
            Else
                l_printer.PrintPreviewNoDisplay(l_datagrid)
            End If
        End If

        ' Whatever the dialog saved, landscape and paper size forced by this call are set back to
        ' the static defaults, so the next table starts from the user's own settings and asks or
        ' enlarges again.
        If log_landscapesettingschanged AndAlso Not IsNothing(SAVEDPAGESETTINGS) Then
            'rimette a posto la condizione landscape in SAVEDPAGESETTINGS se modificata
            'in quel caso le setting della stampante sono considerate come "globali"
            SAVEDPAGESETTINGS.Landscape = sDefaultPageLandscapeSetting

        End If
        If log_columnsettingschanged AndAlso Not IsNothing(SAVEDPAGESETTINGS) Then
            'rimette a posto il formato carta in SAVEDPAGESETTINGS se modificato
            'in quel caso le setting della stampante sono considerate come "globali"
            SAVEDPAGESETTINGS.PaperSize = New PaperSize(sDefaultPaperSize.PaperName,
                                                        sDefaultPaperSize.Width,
                                                        sDefaultPaperSize.Height)

        End If
    End Sub


    ''' <summary>
    ''' Appends a text copy of NewDrg below the rows already in MainDrg: an optional bold heading
    ''' row, an optional row of NewDrg's column headers, then one row per source row holding each
    ''' cell's FormattedValue as a string with its style cloned. Nothing happens when either grid is
    ''' missing or NewDrg has no columns. Every written cell gets Tag = 0 (l_numero_pagina).
    ''' </summary>
    Public Sub AppendDatagrid(
        MainDrg As DataGridView,
        NewDrg As DataGridView,
        IncludeHeader As Boolean,
        l_intestazione As String,
        Optional force_reformatting As Boolean = False)
        'crea una copia del contenuto del datagrid NewDrg all'interno
        'del MainDRG --> appende in coda

        Dim iR, jC, l_currheight, l_nrows, l_ntitles, K As Integer

        Dim l_numero_pagina As Integer = 0 'default
        If IsNothing(MainDrg) Then Exit Sub

        If Not IsNothing(NewDrg) Then

            If NewDrg.ColumnCount > 0 Then

                Abilita_cursore_attesa()

                'inizializzazione del primo dataframe come copia conforme del secondo se la colonna è vuota
                'formattandolo - resetta tutto
                If force_reformatting Then
                    ' force_reformatting turns MainDrg into a read-only grid that fills its width,
                    ' wraps text and is edited only from code.
                    With MainDrg

                        'condizioni lette da https://msdn.microsoft.com/en-us/library/system.windows.forms.datagridview.allowuserto
                        .ReadOnly = True
                        .AllowDrop = True
                        .AllowUserToAddRows = False
                        .AllowUserToDeleteRows = False
                        .AllowUserToOrderColumns = False
                        .AllowUserToResizeColumns = True
                        .AllowUserToResizeRows = False
                        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                        .RowHeadersVisible = False
                        .EditMode = DataGridViewEditMode.EditProgrammatically
                        .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                        .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                        .AutoGenerateColumns = False
                        .ShowCellErrors = True
                        .ShowCellToolTips = ABILITA_TOOLTIP_INSERIMENTO
                        .DefaultCellStyle.WrapMode = DataGridViewTriState.True
                    End With
                End If

                'imposta le colonne del datagridview
                For jC = 1 To Math.Min(MainDrg.Columns.Count, NewDrg.Columns.Count)
                    ' Columns present in both grids take the larger width and the larger minimum
                    ' width.
                    MainDrg.Columns(jC - 1).Width = Math.Max(MainDrg.Columns(jC - 1).Width, NewDrg.Columns(jC - 1).Width)
                    MainDrg.Columns(jC - 1).MinimumWidth = Math.Max(MainDrg.Columns(jC - 1).MinimumWidth, NewDrg.Columns(jC - 1).MinimumWidth)
                Next
                ' Source columns beyond MainDrg's count are added as unsortable text columns, so
                ' MainDrg always ends with at least as many columns as NewDrg. Example: Main has 3
                ' and New 5, so K = 3 and New's columns at indices 3 and 4 are copied as Main's
                ' fourth and fifth.
                K = MainDrg.Columns.Count
                For jC = 1 To NewDrg.Columns.Count - K
                    Dim l_col As New DataGridViewTextBoxColumn
                    l_col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    l_col.SortMode = DataGridViewColumnSortMode.NotSortable
                    l_col.Width = NewDrg.Columns(K + jC - 1).Width
                    l_col.MinimumWidth = NewDrg.Columns(K + jC - 1).MinimumWidth
                    MainDrg.Columns.Add(l_col)
                Next

                'introduce preventivamente due righe bianche in ogni caso se il datagrid contiene già qualcosa....
                If MainDrg.Rows.Count > 0 Then
                    ' Two empty rows separate this block from earlier content; an append into an
                    ' empty grid gets none.
                    MainDrg.Rows.Add()
                    MainDrg.Rows.Add()
                End If

                'inserisce la intestazione 
                If Not String.IsNullOrEmpty(l_intestazione) Then
                    MainDrg.Rows.Add()
                    iR = MainDrg.RowCount - 1
                    ' Heading row: bold at 1.2 times the grid's font size, text in the first cell
                    ' only.
                    Dim default_cellstyle As New DataGridViewCellStyle With {.Font = New Font(MainDrg.Font.FontFamily, CSng(MainDrg.Font.SizeInPoints * 1.2), FontStyle.Bold)}
                    MainDrg.Rows(iR).DefaultCellStyle = default_cellstyle
                    MainDrg.Rows(iR).Cells(0).Value = l_intestazione
                    MainDrg.Rows(iR).Cells(0).Tag = l_numero_pagina
                    MainDrg.Rows(iR).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If

                If NewDrg.Rows.Count > 0 Then
                    'prima le colonne
                    If IncludeHeader Then
                        MainDrg.Rows.Add() 'imposta l'header
                        iR = MainDrg.RowCount - 1

                        'analizza se si tratta di una multilinea per ognuno degli header
                        'se è multilinea imposta il carattere appropriato agli header
                        l_ntitles = 1
                        ' Row height is multiplied by the most lines any header so far contains:
                        ' "Data" & vbCrLf & "valuta" splits into 2 parts, UBound 1, so the row
                        ' becomes twice its starting height. l_currheight is read once before any
                        ' change, so the factor never compounds.
                        l_currheight = MainDrg.Rows(iR).Height
                        Dim default_cellstyle As New DataGridViewCellStyle With {.Font = New Font(MainDrg.Font, FontStyle.Bold Or FontStyle.Italic)}
                        MainDrg.Rows(iR).DefaultCellStyle = default_cellstyle
                        For jC = 0 To NewDrg.Columns.Count - 1
                            ' Each NewDrg column must have a header value, since ToString is
                            ' called on it.
                            l_ntitles = Math.Max(l_ntitles, 1 + UBound(Split(NewDrg.Columns(jC).HeaderCell.Value.ToString, vbCrLf)))
                            MainDrg.Rows(iR).Height = l_currheight * l_ntitles
                            MainDrg.Rows(iR).Cells(jC).Value = NewDrg.Columns(jC).HeaderCell.Value.ToString
                            MainDrg.Rows(iR).Cells(jC).Tag = l_numero_pagina
                            MainDrg.Rows(iR).Cells(jC).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        Next
                    End If

                    ' Source rows are copied as formatted text, so MainDrg holds strings only, and
                    ' each row's height follows the same line-count rule as the header row.
                    For Each NewRow As DataGridViewRow In NewDrg.Rows
                        MainDrg.Rows.Add()
                        iR = MainDrg.RowCount - 1

                        'analisi dell'intestazione
                        'imposta l'intestazione
                        l_nrows = 1
                        l_currheight = MainDrg.Rows(iR).Height
                        ' Row and cell styles are cloned so that later changes to one grid's
                        ' styles leave the other's alone.
                        MainDrg.Rows(iR).DefaultCellStyle = NewRow.DefaultCellStyle.Clone
                        For jC = 0 To NewDrg.Columns.Count - 1
                            l_nrows = Math.Max(l_nrows, 1 + UBound(Split(NewRow.Cells(jC).FormattedValue.ToString, vbCrLf)))
                            MainDrg.Rows(iR).Height = l_currheight * l_nrows
                            MainDrg.Rows(iR).Cells(jC).Value = NewRow.Cells(jC).FormattedValue.ToString
                            MainDrg.Rows(iR).Cells(jC).Tag = l_numero_pagina
                            MainDrg.Rows(iR).Cells(jC).Style = NewRow.Cells(jC).Style.Clone
                        Next

                    Next
                Else
                    ' An empty source still leaves a trace: one italic "Nessun dato" row after the
                    ' heading.
                    MainDrg.Rows.Add()
                    iR = MainDrg.RowCount - 1
                    Dim default_cellstyle As New DataGridViewCellStyle With {.Font = New Font(MainDrg.Font, FontStyle.Italic)}
                    MainDrg.Rows(iR).DefaultCellStyle = default_cellstyle
                    MainDrg.Rows(iR).Cells(0).Value = "Nessun dato"
                    MainDrg.Rows(iR).Cells(0).Tag = l_numero_pagina
                    MainDrg.Rows(iR).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                End If

                Ripristina_cursore()
            End If
        End If

    End Sub




    ''' <summary>
    ''' Text-file counterpart of AppendDatagrid: heading line, optional header line, then one line
    ''' per row, each value from FormattedValue followed by a tab, so every line ends with a tab.
    ''' Returns True without touching the file when there is no grid or no column, True after a full
    ''' write, and False on any exception, in which case lines already written stay in the file.
    ''' </summary>
    Public Function AppendDatagridToFile(
        filename As String,
        NewDrg As DataGridView,
        IncludeHeader As Boolean,
        l_intestazione As String) As Boolean
        'scrive una copia del contenuto del datagrid NewDrg
        'nel file filename --> appende in coda

        Dim l_fileout As StreamWriter = Nothing
        Dim log_newfile As Boolean

        If IsNothing(NewDrg) OrElse NewDrg.ColumnCount <= 0 Then Return True

        Abilita_cursore_attesa()
        Try
            'controllo esistenza file
            If My.Computer.FileSystem.FileExists(filename) Then
                log_newfile = False
            Else
                log_newfile = True
            End If
            ' An existing file is opened for append and first gets two empty lines as a separator;
            ' a missing file is created.
            l_fileout = My.Computer.FileSystem.OpenTextFileWriter(filename, Not log_newfile)

            If Not log_newfile Then
                Dim MyLine As String = ""
                l_fileout.WriteLine(MyLine)
                l_fileout.WriteLine(MyLine)
            End If

            'inserisce la intestazione 
            If Not String.IsNullOrEmpty(l_intestazione) Then
                l_fileout.WriteLine(l_intestazione)
            End If

            If NewDrg.Rows.Count > 0 Then
                'prima le colonne
                If IncludeHeader Then
                    'and now the header output
                    Dim MyLine As String = ""
                    For jC = 0 To NewDrg.Columns.Count - 1
                        MyLine &= NewDrg.Columns(jC).HeaderCell.Value.ToString & vbTab
                    Next

                    ' Line breaks inside headers and values become spaces so each grid row stays
                    ' on one file line; "Data" & vbCrLf & "valuta" is written as "Data valuta".
                    MyLine = MyLine.Replace(vbCrLf, " ")
                    l_fileout.WriteLine(MyLine)
                End If
                For Each NewRow As DataGridViewRow In NewDrg.Rows

                    'and now the row output
                    Dim MyLine As String = ""
                    For jC = 0 To NewDrg.Columns.Count - 1
                        MyLine &= NewRow.Cells(jC).FormattedValue.ToString & vbTab
                    Next

                    MyLine = MyLine.Replace(vbCrLf, " ")
                    l_fileout.WriteLine(MyLine)

                Next
            Else
                ' Mirrors the grid's "Nessun dato" marker for an empty source.
                l_fileout.WriteLine("Nessun dato")
            End If

        Catch ex As Exception
            ' The writer is closed before returning False so the file handle is not kept open; the
            ' cursor is restored on both exits.
            If Not IsNothing(l_fileout) Then l_fileout.Close()
            Ripristina_cursore()
            Return False
        End Try
        l_fileout.Close()
        Ripristina_cursore()
        Return True

    End Function

    ''' <summary>
    ''' Truncates toward zero with Fix instead of rounding to nearest: 2.9 gives 2 and -2.9 gives
    ''' -2. A value outside Long's range makes CLng throw OverflowException.
    ''' </summary>
    Public Function Arrotonda(valore As Double) As Long
        ' --- semplice arrotondamento dato un valore come doublee fornire come output
        'un valore intero long --> mostro come sia possibile arrotondare...
        Dim temp As Double
        temp = Fix(valore)

        Return CLng(temp)

    End Function

    ''' <summary>
    ''' Turns an amount held in millionths of the unit into units truncated to two decimals.
    ''' Example: 12,345,678 / 10000 = 1234.5678, Fix gives 1234, and / 100 gives 12.34; -12,345,678
    ''' gives -12.34 because Fix truncates toward zero. The / operator divides as Double, so no
    ''' integer division rounds the input first.
    ''' </summary>
    Public Function Scala_arrotonda_EURO(valore As Long) As Double
        'partendo da un valore in formato euro cents e decimals
        'lo converte secondo la solita scala --> il valore è troncato ai centesimi

        Dim temp As Double
        temp = Fix(valore / 10000)

        Return (temp / 100)

    End Function



    ''' <summary>
    ''' Builds base_folder\file_name[_suffix].file_ext, returning the first name not yet on disk;
    ''' only existence is checked and nothing is created.
    ''' </summary>
    Public Function Genera_nome_file(
        base_folder As String,
        file_name As String, 'senza suffisso...
        file_suffix As String,
        file_ext As String) As String

        'genera un nome file non presente sul path indicato in base_folder
        'usando file_name come nome base e problemi con eventuali .ext forniti...
        Dim i As Integer

        ' InStrRev is 1-based and finds the last dot: for "dati.txt" it returns 5 and Left keeps
        ' "dati", while "a.b.c" becomes "a.b".
        i = InStrRev(file_name, ".")
        If i > 0 Then
            file_name = Left(file_name, i - 1)
        End If
        If Not String.IsNullOrEmpty(file_suffix) Then
            file_name &= "_" & file_suffix
        End If

        Dim my_file = base_folder & "\" & file_name & "." & file_ext
        ' j is raised before its first use, so the numbering starts at _2, never _1. Example:
        ' report.txt and report_2.txt exist, so report_3.txt is returned.
        If My.Computer.FileSystem.FileExists(my_file) Then
            Dim j As Integer
            'ricerca della prima matricola possibile
            j = 1
            Do
                j += 1
                my_file = base_folder & "\" & file_name & "_" & j.ToString & "." & file_ext

            Loop While My.Computer.FileSystem.FileExists(my_file)
        End If

        Return my_file

    End Function

    ''' <summary>
    ''' Opens file_name with its associated program and, when wait_closure is True, blocks until the
    ''' started process exits. Returns True once the start succeeded, and False after showing an
    ''' error box whose OK/Cancel answer is not used.
    ''' </summary>
    Public Function Visualizza_file(file_name As String, Optional wait_closure As Boolean = True) As Boolean

        'apre un processo per visualizzare il file file_name
        'assumendo che il file di default Windows sia disponibile
        'fa attendere l-utente fino alla chiusura del file di output

        Try
            Dim Info As New ProcessStartInfo()
            Info.CreateNoWindow = False
            Info.UseShellExecute = True
            Info.FileName = file_name
            ' Mono's shell execute fails on Linux ("Access denied", "Cannot find the specified file"):
            ' there xdg-open is started with the file or address.
            If Environment.OSVersion.Platform = PlatformID.Unix Then Info.UseShellExecute = False : Info.FileName = "xdg-open" : Info.Arguments = """" & file_name.Replace("\"c, "/"c) & """"
            Info.WindowStyle = ProcessWindowStyle.Normal
            If wait_closure Then
                ' Process.Start returns Nothing when no new process is started, for example when
                ' the shell hands the file to an already running program, so the wait is skipped
                ' then.
                Using myProcess As Diagnostics.Process = Process.Start(Info)
                    If myProcess IsNot Nothing Then myProcess.WaitForExit()
                End Using
            Else
                Process.Start(Info)
            End If

            Return True

        Catch ex As Exception
            MsgBox("Errore nell'apertura del file " &
                                   file_name & vbCrLf & vbCrLf &
                                   "Verificare che esista in Windows l'associazione di un programma con questo tipo file e che il file sia effettivamente presente nel percorso indicato." & vbCrLf & vbCrLf &
                                   "Errore interno: " & ex.Message,
                                   MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, MSG0x0000)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Puts the wait cursor on every form open at that moment and calls Application.DoEvents after
    ''' each so the change is drawn at once; only the cursor changes, and forms opened later keep
    ''' their normal cursor. Calls are paired with Ripristina_cursore, and because that always
    ''' restores Cursors.Default, an inner pair also ends an outer wait.
    ''' </summary>
    Public Sub Abilita_cursore_attesa()
        'abilita la clessidra e disabilita ogni tipo di interazione
        'da tastiera o dal mouse

        GLOBAL_PREV_CURSOR = Cursors.Default
        For Each MyForm As System.Windows.Forms.Form In My.Application.OpenForms
            MyForm.Cursor = Cursors.WaitCursor
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Puts GLOBAL_PREV_CURSOR, Cursors.Default in practice, back on every open form, processing
    ''' pending messages after each.
    ''' </summary>
    Public Sub Ripristina_cursore()

        For Each MyForm As System.Windows.Forms.Form In My.Application.OpenForms
            MyForm.Cursor = GLOBAL_PREV_CURSOR
            Application.DoEvents()
        Next

    End Sub


    ''' <summary>
    ''' Reads a date written as giorno/mese/anno (DTFI.ShortDatePattern) or typed in a cell. With
    ''' only day and month, the year is l_anno; -1 accepts whole dates only. l_data is set only on
    ''' success.
    ''' </summary>
    Public Function CalcolaData(ByVal l_stringa As String, ByRef l_data As Date, ByVal l_anno As Integer) As Boolean
        Dim l_parti() As String
        Dim l_risultato As Date

        If String.IsNullOrEmpty(l_stringa) Then Return False
        ' Splits the trimmed text on "/", "-" or "." and checks the parts against the rules in the
        ' summary. With l_anno positive, "5.3" becomes "5/3/" followed by l_anno padded to four
        ' digits and parses as day 5, month 3. "5-3" with l_anno 0 or less, or any input with one
        ' part or four parts, returns False. Two-digit years follow the invariant calendar's
        ' two-digit-year rule.
        l_parti = l_stringa.Trim.Split(New Char() {"/"c, "-"c, "."c})
        If l_parti.Length = 2 AndAlso l_anno > 0 Then
            ReDim Preserve l_parti(2)
            l_parti(2) = l_anno.ToString("0000")
        ElseIf l_parti.Length <> 3 Then
            Return False
        End If
        If Not Date.TryParseExact(String.Join("/", l_parti), New String() {"d/M/yyyy", "d/M/yy"},
                                  CultureInfo.InvariantCulture, DateTimeStyles.None, l_risultato) Then Return False
        l_data = l_risultato
        Return True
    End Function


    ''' <summary>
    ''' Asks the licence library, as the licence status item does; messaggio and tipo hold its
    ''' answer (error text, licence type).
    ''' </summary>
    Public Function Licenza_valida(ByRef messaggio As String, Optional ByRef tipo As Byte = 0) As Boolean
        ' Forwards to CGSecurity.Registry.OnValidate with fixed arguments 0, 0, 0 and False. The
        ' credit, update count, expiry and customer details it returns are dropped here, only
        ' messaggio and tipo reach the caller, and the result is the library's own answer.
        Dim credito As Long, aggiornamenti As Integer, scadenza As Date, customer_info As String = ""
        Return CGSecurity.Registry.OnValidate(0, 0, 0, False, credito, tipo, aggiornamenti, scadenza, messaggio, customer_info)
    End Function
End Module
