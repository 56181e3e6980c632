Imports System.IO
Imports System.Reflection

''' <summary>
''' The quarter entry form under Mono: its tab pages and its grids bound again, opened by
''' Form_principale as behind the licence.
''' </summary>
Public Class QuarterEntryMonoTests
    Private Const PRIVATO As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Shared Sub New()
        Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
        Inizializza_PARAMETRI_DATA_DISPONIBILE()
    End Sub

    ' Text typed into a cell of the grid and committed, as the user does.
    Private Shared Sub Digita(g As DataGridView, riga As Integer, colonna As Integer, testo As String)
        g.CurrentCell = g.Rows(riga).Cells(colonna)
        g.BeginEdit(True)
        g.EditingControl.Text = testo
        Assert.True(g.EndEdit())
    End Sub

    ' A key pressed in the grid as under DoEvents: KeyDown with no PreviewKeyDown before it.
    Private Shared Sub Tasto(g As DataGridView, premuto As Keys)
        GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g, New Object() {New KeyEventArgs(premuto)})
    End Sub

    ' The movements grid of 2002 Q1 holding one movement on each date.
    Private Shared Function Trimestre(conto As dati_conto, ParamArray giorni() As Date) As dati_trimestre
        Return ProjectTests.Trimestre(conto, 2002, 1, giorni.Select(Function(d) ProjectTests.Movimento(d, 0, 2500000000L)).ToArray(), Nothing)
    End Function

    <Fact>
    Public Sub Apertura_mostra_la_griglia_dei_movimenti()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Assert.Empty(catcher.Texts)
            Assert.Same(f.movimenti_DataGrid.Parent.Parent.Parent, f.TabControl.SelectedTab)
            Assert.True(f.movimenti_DataGrid.Visible)
            f.Close()
        End Using
    End Sub

    ' Under Mono RowLeave, raised while Use had the grid unbound, threw; and the first item read
    ' into the empty list moved the grid onto its new row, which added blank movements.
    <Fact>
    Public Sub Carica_movimenti_porta_nel_trimestre_solo_i_movimenti_del_file()
        Dim conto As New dati_conto()
        Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".mvn")
        File.WriteAllLines(nome, {"Data operazione" & vbTab & "Data valuta" & vbTab & "Dare" & vbTab & "Avere",
                                  "10/01/2003" & vbTab & "10/01/2003" & vbTab & vbTab & "2.500,00",
                                  "20/02/2003" & vbTab & "22/02/2003" & vbTab & "4.000,00"})
        Using catcher As New MessageBoxCatcher() With {.FileName = nome}, principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.Carica_Button.PerformClick()
            Assert.DoesNotContain("L'aggiornamento dei dati inseriti non è andato a buon fine.", catcher.Texts)
            Assert.Equal({#1/10/2003#, #2/20/2003#}, conto.get_trimestre(2003, 1).lista_movimenti.Select(Function(m) m.data))
            Assert.Equal(3, f.movimenti_DataGrid.Rows.Count)
            f.Close()
        End Using
        File.Delete(nome)
    End Sub

    ' Under Mono a click on the grid, after the file dialog had left the keyboard nowhere, made a
    ' cell current but did not give the grid the keyboard.
    <Fact>
    Public Sub Clic_dopo_Carica_movimenti_da_la_tastiera_alla_griglia()
        Dim conto As New dati_conto()
        Dim nome As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".mvn")
        File.WriteAllLines(nome, {"Data operazione" & vbTab & "Data valuta" & vbTab & "Dare" & vbTab & "Avere",
                                  "10/01/2003" & vbTab & "10/01/2003" & vbTab & vbTab & "2.500,00"})
        Using catcher As New MessageBoxCatcher() With {.FileName = nome}, principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.Carica_Button.PerformClick()
            Dim g As DataGridView = f.movimenti_DataGrid
            Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(3, 0, False)
            Dim punto As New IntPtr((r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2))
            For Each messaggio As Integer In {&H201, &H202}
                GetType(Control).GetMethod("WndProc", PRIVATO).Invoke(g, New Object() {Message.Create(g.Handle, messaggio, New IntPtr(1), punto)})
            Next
            Assert.Equal(New Drawing.Point(3, 0), g.CurrentCellAddress)
            Assert.True(g.ContainsFocus)
            f.Close()
        End Using
        File.Delete(nome)
    End Sub

    ' Under Mono the new row of a bound grid added two items, and a cell left in it cancelled the
    ' row: the item is at once an ordinary row, with the defaults of DefaultValuesNeeded.
    <Fact>
    Public Sub Nuova_riga_aggiunge_un_solo_movimento()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(1)
            Assert.Equal(1, CType(g.DataSource, IList).Count)
            Assert.Equal(2, g.Rows.Count)
            Assert.Equal(#1/1/2003#, CType(g.DataSource, IList)(0).data)
            f.Close()
        End Using
    End Sub

    ' Mono's text box of a cell kept the Tab; the grid moves to the next cell.
    <Fact>
    Public Sub Tab_nella_cella_passa_alla_cella_seguente()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(1)
            g.BeginEdit(True)
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g.EditingControl, New Object() {New KeyEventArgs(Keys.Tab)})
            Assert.Equal(New Drawing.Point(2, 0), g.CurrentCellAddress)
            f.Close()
        End Using
    End Sub

    ' Mono converted the typed amount with the type's converter ("2500,00" is no Long) instead of
    ' raising CellValidating and CellParsing.
    <Fact>
    Public Sub Importo_digitato_arriva_nel_movimento()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            Digita(g, 0, 4, "2500,00")
            Assert.Equal(2500000000L, CType(g.DataSource, IList)(0).avere)
            f.Close()
        End Using
    End Sub

    ' A rate typed into the new row of "Tassi a debito" is in the quarter after OK.
    <Fact>
    Public Sub OK_porta_nel_trimestre_il_tasso_digitato()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.TabControl.SelectedIndex = 1
            Dim g As DataGridView = f.tassi_debito_DataGrid
            Digita(g, 0, 1, "12,5")
            f.Button_OK.PerformClick()
            Assert.DoesNotContain("Uno o più righe non avevano data decorrenza e quindi sono state eliminate.", catcher.Texts)
            Assert.Equal(0.125, conto.get_trimestre(2003, 1).lista_tassi_debito.Single().parametro)
        End Using
    End Sub

    ' Under Mono the item added for the new row stayed when the user left the row untouched;
    ' .NET cancels it.
    <Fact>
    Public Sub Nuova_riga_lasciata_intatta_non_aggiunge_movimenti()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            Digita(g, 0, 4, "2500,00")
            g.CurrentCell = g.Rows(1).Cells(4)
            g.CurrentCell = g.Rows(0).Cells(4)
            Application.DoEvents()
            Assert.Equal(1, CType(g.DataSource, IList).Count)
            Assert.Equal(2, g.Rows.Count)
            f.Close()
        End Using
    End Sub

    ' Under Mono OK, which validates nothing there, kept the item of a new row entered and left
    ' untouched as an empty movement; .NET cancels it.
    <Fact>
    Public Sub OK_non_porta_nel_trimestre_la_nuova_riga_intatta()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            Digita(g, 0, 4, "2500,00")
            g.CurrentCell = g.Rows(1).Cells(5)
            f.Button_OK.PerformClick()
            Assert.Equal({2500000000L}, conto.get_trimestre(2003, 1).lista_movimenti.Select(Function(m) m.avere))
        End Using
    End Sub

    ' Under Mono the window, activated again as a refused value's message closed, selected its
    ' outer container: the grid was left, its cell validated again (a second message) and the
    ' keyboard stayed on the container.
    <Fact>
    Public Sub Messaggio_di_valore_rifiutato_lascia_la_tastiera_nella_cella()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.Focus()
            g.CurrentCell = g.Rows(0).Cells(1)
            g.BeginEdit(True)
            g.EditingControl.Text = "15/05/2003"
            Assert.False(g.EndEdit())
            Dim attiva As Message = Message.Create(f.Handle, &H6, New IntPtr(1), IntPtr.Zero)
            GetType(Form).GetMethod("WndProc", PRIVATO).Invoke(f, New Object() {attiva})
            Assert.Equal({"Data operazione successiva alla fine del trimestre"}, catcher.Texts)
            Assert.True(g.EditingControl.Focused)
            g.CancelEdit()
            f.Close()
        End Using
    End Sub

    ' Mono's text box of a cell kept the Escape; the grid cancels the edit and has the keyboard.
    <Fact>
    Public Sub Esc_nella_cella_annulla_il_testo_digitato()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.Focus()
            g.CurrentCell = g.Rows(0).Cells(4)
            g.BeginEdit(True)
            g.EditingControl.Text = "10"
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g.EditingControl, New Object() {New KeyEventArgs(Keys.Escape)})
            Assert.False(g.IsCurrentCellInEditMode)
            Assert.True(g.Focused)
            Assert.Equal(0L, CType(g.DataSource, IList)(0).avere)
            f.Close()
        End Using
    End Sub

    ' Under Mono Escape out of edit mode left the new row's item; .NET cancels the new row.
    <Fact>
    Public Sub Esc_sulla_nuova_riga_intatta_la_annulla()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            Digita(g, 0, 4, "2500,00")
            g.CurrentCell = g.Rows(1).Cells(1)
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g, New Object() {New KeyEventArgs(Keys.Escape)})
            Assert.Equal(1, CType(g.DataSource, IList).Count)
            Assert.Equal(2, g.Rows.Count)
            f.Close()
        End Using
    End Sub

    ' Under Mono the balances grid added two items for its new row and, leaving the first without
    ' a date, took it away with a message and threw; a balance typed is in the quarter after OK.
    <Fact>
    Public Sub OK_porta_nel_trimestre_il_saldo_digitato()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.tipo_inserimento_ComboBox.SelectedIndex = 1
            GetType(Form_inser_trimestre).GetMethod("tipo_inserimento_ComboBox_SelectionChangeCommitted", PRIVATO).Invoke(f, New Object() {Nothing, EventArgs.Empty})
            Dim g As DataGridView = f.scalare_DataGrid
            Digita(g, 0, 0, "10/01/2003")
            Digita(g, 0, 1, "1000")
            f.Button_OK.PerformClick()
            Assert.Empty(catcher.Texts)
            Dim saldo As riga_scalare = conto.get_trimestre(2003, 1).lista_scalare.Single()
            Assert.Equal(#1/10/2003#, saldo.valuta)
            Assert.Equal(1000000000L, saldo.saldi)
            ' Sorted on the balance, the list goes back to the order typed when the sort is taken
            ' away through its own interface.
            Dim lista As New MyBindingList(Of riga_scalare) From {saldo, New riga_scalare With {.saldi = 2 * saldo.saldi}}
            Dim elenco As ComponentModel.IBindingList = lista
            elenco.ApplySort(ComponentModel.TypeDescriptor.GetProperties(GetType(riga_scalare))("saldi"), ComponentModel.ListSortDirection.Descending)
            elenco.RemoveSort()
            Assert.Same(saldo, lista(0))
        End Using
        ' The form's next new quarter would take the entry mode of this one.
        GetType(Form_inser_trimestre).GetField("m_last_trimestre", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ' Under Mono Return moved the current cell down onto the new row; the project moves it to the
    ' next cell, as on .NET.
    <Fact>
    Public Sub Invio_passa_alla_cella_seguente()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            Digita(g, 0, 4, "2500,00")
            g.CurrentCell = g.Rows(0).Cells(5)
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g, New Object() {New KeyEventArgs(Keys.Return)})
            Assert.Equal(New Drawing.Point(6, 0), g.CurrentCellAddress)
            Assert.Equal(1, CType(g.DataSource, IList).Count)
            f.Close()
        End Using
    End Sub

    ' Under Mono Delete on an amount, out of edit mode, left it as it was (no PreviewKeyDown under
    ' DoEvents); the project resets it to 0.
    <Fact>
    Public Sub Canc_azzera_l_importo()
        Dim conto As New dati_conto()
        Trimestre(conto, #1/15/2002#)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(4)
            Tasto(g, Keys.Delete)
            Assert.Equal(0L, CType(g.DataSource, IList)(0).avere)
            f.Close()
        End Using
    End Sub

    ' Under Mono Down on a description moved to the row below; the project opens its list,
    <Fact>
    Public Sub Giu_sulla_descrizione_apre_la_lista()
        Dim conto As New dati_conto()
        Trimestre(conto, #1/15/2002#, #2/20/2002#)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(5)
            Tasto(g, Keys.Down)
            Assert.Equal(New Drawing.Point(5, 0), g.CurrentCellAddress)
            Assert.True(CType(g.EditingControl, ComboBox).DroppedDown)
            ' and its box shows the cell's text, as on .NET (Mono's showed nothing)
            Assert.Equal("0 - Generica (disp. valuta)", g.EditingControl.Text)
            f.Close()
        End Using
    End Sub

    ' Under Mono an item picked in the list of "Condizione rimessa" was converted by the enum's
    ' converter, which refused it: the cell stayed in edit mode with its old value.
    <Fact>
    Public Sub Rimessa_scelta_nella_lista_arriva_nel_movimento()
        Dim conto As New dati_conto()
        Trimestre(conto, #1/15/2002#, #2/20/2002#)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(6)
            g.BeginEdit(True)
            CType(g.EditingControl, ComboBox).SelectedIndex = 1
            g.CurrentCell = g.Rows(1).Cells(9)
            Assert.Equal(New Drawing.Point(9, 1), g.CurrentCellAddress)
            Assert.Equal(tipo_rimessa.saldo_neg_intra_extra, CType(g.DataSource, IList)(0).rimessa)
            f.Close()
        End Using
    End Sub

    ' Under Mono a row picked by its header did not become current, so Delete reset the current
    ' cell instead; and removing the last row Mono moved onto the new row and added a movement.
    <Fact>
    Public Sub Ultima_riga_scelta_dall_intestazione_tolta_con_Canc()
        Dim conto As New dati_conto()
        Trimestre(conto, #1/15/2002#, #2/20/2002#, #3/10/2002#)
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2002, 1)
            f.Show(principale)
            Dim g As DataGridView = f.movimenti_DataGrid
            g.CurrentCell = g.Rows(0).Cells(9)
            Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(-1, 2, False)
            GetType(Control).GetMethod("OnMouseDown", PRIVATO).Invoke(g, New Object() {New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)})
            Tasto(g, Keys.Delete)
            Assert.Equal({#1/15/2002#, #2/20/2002#}, CType(g.DataSource, IEnumerable).Cast(Of riga_movimenti).Select(Function(m) m.data))
            Assert.Equal(3, g.Rows.Count)
            f.Close()
        End Using
    End Sub

    ' Under Mono the movements grid, cleared as its handle was created on the empty list, counted
    ' as changed, and OK kept the untouched quarter in the account.
    <Fact>
    Public Sub OK_non_aggiunge_il_trimestre_intatto()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.Button_OK.PerformClick()
            Assert.Null(conto.get_trimestre(2003, 1))
        End Using
    End Sub

    ' Under DoEvents Mono raises no PreviewKeyDown, so Delete left the limit of a rate as it was.
    <Fact>
    Public Sub Canc_sul_limite_da_nessun_limite()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.TabControl.SelectedIndex = 1
            Dim g As DataGridView = f.tassi_debito_DataGrid
            Digita(g, 0, 2, "5000")
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g, New Object() {New KeyEventArgs(Keys.Delete)})
            Assert.Equal(Long.MaxValue, CType(g.DataSource, IList)(0).limite)
            f.Close()
        End Using
    End Sub

    ' Mono's text cell edits in its own text box, not in MyTextBoxEditingControl, so Return left
    ' the cell in edit mode; it commits the value and moves to the next cell, as on .NET.
    <Fact>
    Public Sub Invio_nella_cella_conferma_e_passa_alla_cella_seguente()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.TabControl.SelectedIndex = 1
            Dim g As DataGridView = f.tassi_debito_DataGrid
            g.CurrentCell = g.Rows(0).Cells(1)
            g.BeginEdit(True)
            g.EditingControl.Text = "11"
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(g.EditingControl, New Object() {New KeyEventArgs(Keys.Return)})
            Assert.Equal(New Drawing.Point(2, 0), g.CurrentCellAddress)
            Assert.Equal(0.11, CType(g.DataSource, IList)(0).parametro)
            f.Close()
        End Using
    End Sub

    ' Mono's PerformClick of OK validated nothing, so a rate still being edited was lost.
    <Fact>
    Public Sub OK_porta_nel_trimestre_il_tasso_ancora_in_modifica()
        Dim conto As New dati_conto()
        Using catcher As New MessageBoxCatcher(), principale As Form_principale = QuarterFormTests.Finestra_principale(conto), f As New Form_inser_trimestre(conto, 2003, 1)
            f.Show(principale)
            f.TabControl.SelectedIndex = 1
            Dim g As DataGridView = f.tassi_debito_DataGrid
            g.CurrentCell = g.Rows(0).Cells(1)
            g.BeginEdit(True)
            g.EditingControl.Text = "11"
            f.Button_OK.PerformClick()
            Assert.Equal(0.11, conto.get_trimestre(2003, 1).lista_tassi_debito.Single().parametro)
        End Using
    End Sub
End Class
