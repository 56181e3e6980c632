' Builds a read-only reference grid that lists every value of the tipo_operazione enumeration,
' each shown as its number and its description text. Values are split into blocks of up to
' ROWS_PER_BLOCK rows, and each block occupies a number column and a text column side by side. On
' load the grid is cleared, rebuilt and refreshed. The form is then sized from the block count and
' row heights and placed to the right of the form passed to the constructor, and that form is
' moved as well so the two fit on the primary screen.
Imports CogeDB

Public Class Form_elenco_descrizioni
    ''' <summary>
    ''' Form received by the constructor; Load reads its size and position and also moves it.
    ''' </summary>
    Private parent_form As Form
    ''' <summary>
    ''' Set by Inizializza_Griglia. It must run before the width calculation in Load, which
    ''' multiplies by this value.
    ''' </summary>
    Private NUM_BLOCKS As Integer
    ''' <summary>
    ''' Maximum rows per block. Rows are created only while filling the first block, so no block may
    ''' need more rows than this.
    ''' </summary>
    Private Const ROWS_PER_BLOCK As Integer = 70
    Private NUM_WIDTH As Integer = 25
    Private TEXT_WIDTH As Integer = 150

    Public Sub New(ByVal l_form As Form)
        InitializeComponent()
        parent_form = l_form
    End Sub

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim l_x_offset, l_y_offset, l_width, l_height, l_parent_x As Integer

        'rimuove tutte le righe e le colonne dalla griglia
        Pulisci_Griglia(descrizioni_DataGrid)
        'inizializza il datagrid
        Inizializza_Griglia(descrizioni_DataGrid)
        'riempe il datagrid
        RefreshDatagrids(descrizioni_DataGrid, False)

        'Determina il posizionamento della form
        l_width = 10 + (NUM_WIDTH + TEXT_WIDTH) * NUM_BLOCKS
        'se la form non viene visualizzata tutta allora:
        If (l_width + parent_form.Width + 150) > Screen.PrimaryScreen.Bounds.Width Then
            'sposta la form principale verso sinistra e sfrutta al massimo la larghezza dello schermo
            l_width = Screen.PrimaryScreen.Bounds.Width - parent_form.Width - 150
            l_parent_x = 50
        Else
            'centra tra la form principale
            l_parent_x = (Screen.PrimaryScreen.Bounds.Width - l_width - parent_form.Width - 50) / 2
        End If
        ' The form sits 50 pixels to the right of the parent. Example: screen 1920, parent 800,
        ' two blocks giving width 10+175*2=360. Then 360+800+150=1310 fits, the parent goes to
        ' x=(1920-360-800-50)/2=355 and this form to 355+800+50=1205.
        l_x_offset = l_parent_x + parent_form.Width + 50

        Dim l_i As Integer
        'set the row height for the descrizioni_DataGrid
        For l_i = 2 To descrizioni_DataGrid.Rows.Count
            ' Every row is given row 0's height, so the height below is rows times one height.
            ' This and the next step need at least one row.
            descrizioni_DataGrid.Rows(l_i - 1).Height = descrizioni_DataGrid.Rows(0).Height
        Next
        'Determine the height
        l_height = 28 + (descrizioni_DataGrid.Rows.Count) * descrizioni_DataGrid.Rows(0).Height

        Dim l_top As Integer
        If l_height <= parent_form.Height Then
            ' The grid fits beside the parent, so the parent keeps its vertical position and this
            ' form is centred on it.
            l_top = parent_form.Location.Y
            'centra rispetto alla sua form principale
            l_y_offset = l_top + (parent_form.Height - l_height) / 2
        Else
            'se è più alta dello schermo
            If l_height > (Screen.PrimaryScreen.Bounds.Height - 20 - 30) Then
                ' Too tall for the screen: height is capped at the screen height minus 50, and the
                ' grid scrolls instead.
                l_height = Screen.PrimaryScreen.Bounds.Height - 20 - 30
            End If
            l_y_offset = (Screen.PrimaryScreen.Bounds.Height - 30 - l_height) / 2
            ' The parent is re-centred vertically on the screen with the same 30-pixel allowance
            ' used for this form.
            l_top = (Screen.PrimaryScreen.Bounds.Height - 30 - parent_form.Height) / 2
        End If

        'crea l'effetto flash mentre cambiano le forms
        Me.Size = New Size(l_width, l_height)
        Me.Location = New Point(l_x_offset, l_y_offset)
        parent_form.Location = New Point(l_parent_x, l_top)
        ' Processes pending messages so the new size and both positions are painted at once.
        Application.DoEvents()
    End Sub

    Private Sub Pulisci_Griglia(ByVal l_DataGrid As DataGridView)
        Dim l_row As DataGridViewRow
        Dim l_col As DataGridViewColumn

        ' Nothing to clear when no grid is passed.
        If IsNothing(l_DataGrid) Then Exit Sub
        If l_DataGrid.Rows.Count > 0 Then
            ' Each row and column is disposed before its collection is cleared.
            For Each l_row In l_DataGrid.Rows
                'rimuove le row dal datagrid e destroy l'object
                l_row.Dispose()
            Next
            l_DataGrid.Rows.Clear()
        End If
        If l_DataGrid.Columns.Count > 0 Then
            For Each l_col In l_DataGrid.Columns
                'rimuove le columns e destroy l'object
                l_col.Dispose()
            Next
            l_DataGrid.Columns.Clear()
        End If
    End Sub
    Private Sub Inizializza_Griglia(ByVal l_DataGrid As DataGridView)
        With l_DataGrid
            .ReadOnly = True
            .AllowDrop = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeColumns = False
            .AllowUserToResizeRows = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .RowHeadersVisible = False
            .ColumnHeadersVisible = False
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .AutoGenerateColumns = False
            .ShowCellErrors = False
            .ShowCellToolTips = False
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True 'La cella wrap to several lines
            .DefaultCellStyle.BackColor = Color.LemonChiffon
            .DefaultCellStyle.ForeColor = Color.Black
            .BackgroundColor = .DefaultCellStyle.BackColor
        End With

        'Inserisce i tipi di operazione nel datagrid descrizioni_DataGrid
        Dim tutte_operazioni As Array = System.Enum.GetValues(GetType(tipo_operazione))
        Dim colonna As DataGridViewTextBoxColumn

        ' Ceiling division. For example, 150 values give (149)\70+1=3 blocks, and 140 give 2.
        NUM_BLOCKS = (tutte_operazioni.Length - 1) \ ROWS_PER_BLOCK + 1
        '
        If NUM_BLOCKS > 2 Then
            'riduce il font
            Dim l_font As New Font("Microsoft Sans Serif", 6.5!)
            l_DataGrid.DefaultCellStyle.Font = l_font
        End If


        Dim l_blocchi_per_riga = 2
        ' Two columns per block: first the number, then the text.
        For l_j = 1 To NUM_BLOCKS
            For l_i = 1 To l_blocchi_per_riga
                colonna = New DataGridViewTextBoxColumn
                colonna.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                colonna.SortMode = DataGridViewColumnSortMode.NotSortable
                If l_i = 1 Then 'numero
                    colonna.Width = NUM_WIDTH
                    colonna.MinimumWidth = NUM_WIDTH
                Else            'testo
                    colonna.Width = TEXT_WIDTH
                    colonna.MinimumWidth = TEXT_WIDTH
                End If
                l_DataGrid.Columns.Add(colonna)
                colonna = Nothing
            Next
        Next

        Dim l_row_index As Integer = 0
        Dim l_start_index As Integer = 0
        For l_j = tutte_operazioni.GetLowerBound(0) To tutte_operazioni.GetUpperBound(0)

            ' Block index of this value. Its cells are columns 2*block and 2*block+1. For example,
            ' index 75 is in block 1, row 5, columns 2 and 3.
            l_start_index = l_j \ ROWS_PER_BLOCK
            ' Only the first block adds rows. Later blocks reuse those rows, restarting at row 0
            ' whenever the index reaches a multiple of ROWS_PER_BLOCK.
            If l_start_index = 0 Then
                'aggiunge una NUOVA riga al datagrid
                l_DataGrid.Rows.Add()
            Else
                If l_j Mod ROWS_PER_BLOCK = 0 Then l_row_index = 0
            End If
            ' Number cell holds the enum's integer value, right-aligned. The text cell holds the
            ' description from riga_movimenti.
            l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 0).Value = CType(tutte_operazioni.GetValue(l_j), Integer)
            l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 0).Style.Alignment = DataGridViewContentAlignment.MiddleRight
            l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 1).Value = riga_movimenti.descrizione2stringa(CType(tutte_operazioni.GetValue(l_j), tipo_operazione))
            l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 1).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' Operations that riga_movimenti flags as competenza get both cells coloured, unlike
            ' the grid's default background.
            If riga_movimenti.Is_operazione_competenza(CType(tutte_operazioni.GetValue(l_j), tipo_operazione)) Then
                l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 0).Style.BackColor = Color.Aquamarine
                l_DataGrid.Rows(l_row_index).Cells(2 * l_start_index + 1).Style.BackColor = Color.Aquamarine
            End If
            l_row_index += 1
        Next
    End Sub

    Private Sub descrizioni_DataGrid_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles descrizioni_DataGrid.Scroll
        descrizioni_DataGrid.RowHeadersVisible = True
        ' On each scroll, the visible rows are refitted to their wrapped text. Row headers are
        ' shown only while the resize runs and are then hidden again.
        descrizioni_DataGrid.AutoResizeRows(DataGridViewAutoSizeRowsMode.DisplayedCells)
        descrizioni_DataGrid.RowHeadersVisible = False
    End Sub

End Class
