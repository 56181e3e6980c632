''' <summary>
''' Shows the details of one entry of m_indici_rimesse at a time for the account in m_conto, with
''' prev/next buttons to move between entries. The constructor stores the recalculator, the index
''' list, the account, the year and the quarter, and Load then calls aggiorna_controlli. That method
''' fills the header labels from the quarter's data, or hides them when the year and quarter are
''' both zero. It then asks m_ricalcolatore to fill dettagli_DataGridView for the current index.
''' m_tipo_valuta, set there, is reused by the grid's formatting and mouse-enter handlers, and
''' saving and printing pass the grid to shared helpers.
''' </summary>
Public Class Form_dettagli_rimesse

    Private m_conto As dati_conto
    Private m_ricalcolatore As ricalcolatore

    Private m_anno As Integer
    Private m_quarto As Byte
    ''' <summary>
    ''' Set only in aggiorna_controlli, from the quarter or forced to VALUTA_EURO, and passed to the
    ''' grid fill and to both cell event handlers.
    ''' </summary>
    Private m_tipo_valuta As Byte
    '
    ' indici sui vettori contenuti nella struttura dati
    '
    Private m_indici_rimesse As List(Of Integer)
    '
    ' indice corrente delle rimesse accessibile in lettura
    '
    Private m_indice_corrente As Integer

    ''' <summary>
    ''' The fields are stored before InitializeComponent. The list is kept by reference, so later
    ''' changes to it by the caller are seen here. The current position always starts at 0.
    ''' </summary>
    Public Sub New(ByVal l_ricalcolatore As ricalcolatore, _
                   ByVal lindici_rimesse As List(Of Integer), _
                   ByVal lconto As dati_conto, _
                   ByVal lanno As Integer, _
                   ByVal lquarto As Byte)
        '
        ' archiviazione dati
        '
        m_ricalcolatore = l_ricalcolatore
        m_indici_rimesse = lindici_rimesse
        m_indice_corrente = 0
        m_conto = lconto
        m_anno = lanno
        m_quarto = lquarto
        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' aggiorna_controlli exits at once while Me.Visible is False, so the labels and the grid are
    ''' only filled once the form counts as visible.
    ''' </summary>
    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' titolo
        '
        Me.Text = "Visualizzazione dettagli rimesse" & funzioni_generali.CalcolaNomeIntestazione(True)
        '
        ' per il tooltip
        '
        funzioni_generali.SetNotaTooltip(NomeConto_Label)
        '
        ' aggiorna controlli
        '
        aggiorna_controlli()
        '
        ' rinfresca i datagrid
        '
        RefreshDatagrids(Me, True)
        '
        ' messa a fuoco
        '
        dummy_Button.Select()
    End Sub

    '
    ' uscita dal form
    '
    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        Me.Close()
    End Sub

    '
    ' salvataggio dati
    ' 
    Private Sub Salva_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salva_Button.Click
        ' Salva_Griglia returns False on failure, and only that case shows the error box. A
        ' successful save shows nothing.
        If Not m_ricalcolatore.Salva_Griglia(Me.SaveFileDialog, dettagli_DataGridView) Then
            MsgBox("Il salvataggio dei dati dei dettagli rimesse solutorie non è andato a buon fine.", MsgBoxStyle.Critical, stringhe_messaggi.MSG0x0000)
        End If
    End Sub

    Private Sub stampa_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stampa_Button.Click
        PrintDataGrid(dettagli_DataGridView, "Analisi ricalcolo", "Dettagli rimesse solutorie", m_conto, True)
    End Sub

    ''' <summary>
    ''' Increments and then clamps to the last position. With three entries, position 2 becomes 3
    ''' and is set back to 2, so extra clicks have no effect.
    ''' </summary>
    Private Sub next_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles next_Button.Click

        m_indice_corrente = m_indice_corrente + 1
        If m_indice_corrente > m_indici_rimesse.Count - 1 Then
            m_indice_corrente = m_indici_rimesse.Count - 1
        End If

        aggiorna_controlli()
    End Sub

    ''' <summary>
    ''' Clamped at 0, so repeated clicks on the first entry leave the position unchanged.
    ''' </summary>
    Private Sub prev_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles prev_Button.Click

        m_indice_corrente = m_indice_corrente - 1
        If m_indice_corrente < 0 Then
            m_indice_corrente = 0
        End If

        aggiorna_controlli()
    End Sub

    Private Sub aggiorna_controlli()

        If Not Me.Visible Then
            Exit Sub
        End If
        '
        ' nel caso sia stato scelto conto storico disabilito i campi specifici del trimestre
        '
        If m_quarto = 0 And m_anno = 0 Then
            quarto_name_Label.Visible = False
            Anno_name_Label.Visible = False
            quarto_Label.Visible = False
            anno_Label.Visible = False

            valuta_name_label.Visible = False
            Label_valuta.Visible = False

            inserimento_name_label.Visible = False
            Label_inserimento.Visible = False

            aliquota_name_Label.Visible = False
            Label_aliquota.Visible = False

            storica_Label.Visible = True

            m_tipo_valuta = VALUTA_EURO

        Else
            ' altrimenti se giusto, abilita e imposta
            '
            Dim ltrimestre As dati_trimestre

            ' The returned quarter supplies both the currency and the insertion type shown below.
            ltrimestre = m_conto.get_trimestre(m_anno, m_quarto)
            '
            ' trimestre
            '
            quarto_name_Label.Visible = True
            quarto_Label.Visible = True
            quarto_Label.Text = m_quarto.ToString
            '
            ' anno
            '
            Anno_name_Label.Visible = True
            anno_Label.Visible = True
            anno_Label.Text = m_anno.ToString
            '
            ' valuta
            '
            valuta_name_label.Visible = True
            Label_valuta.Visible = True

            m_tipo_valuta = ltrimestre.tipo_valuta
            ' Any value other than VALUTA_LIRE is shown as Euro.
            If m_tipo_valuta = VALUTA_LIRE Then
                Label_valuta.Text = "Lira"
            Else
                Label_valuta.Text = "Euro"
            End If
            '
            ' tipo inserimento
            '
            inserimento_name_label.Visible = True
            Label_inserimento.Visible = True
            If ltrimestre.tipo_inserimento = INS_SCALARE Then
                Label_inserimento.Text = "Conto scalare"
            Else
                Label_inserimento.Text = "Conto movimenti"
            End If
            '
            ' aliquota fiscale
            '
            aliquota_name_Label.Visible = True
            Label_aliquota.Visible = True
            ' The stored rate is a fraction shown as a percentage with three decimals. For
            ' example, 0.275 becomes 27.5 and is shown as 27.500 with a leading zero, no
            ' parentheses and digit grouping. The separators follow the current culture.
            Label_aliquota.Text = FormatNumber(m_conto.get_aliquota_fiscale_trimestre(m_anno, m_quarto) * 100, _
                                                3, TriState.True, TriState.False, TriState.True)
            '
            storica_Label.Visible = False
        End If

        '
        ' dati del conto ( servono solo per controllo ed info)

        NomeConto_Label.Text = m_conto.nome
        data_conto_Label.Text = m_conto.data_creazione.ToString(DTFI.ShortDatePattern)
        IDconto_Label.Text = m_conto.IDstringa

        '
        ' gestione delle label (selezione e dettaglio rimessa)
        '
        '
        ' test priva di date
        '   
        If IsNothing(m_indici_rimesse) OrElse m_indici_rimesse.Count = 0 Then

            nothing_Label.Visible = True
            selezione_Label.Visible = False
            prev_Button.Visible = False
            next_Button.Visible = False
            Exit Sub
        Else
            ' A single entry needs no navigation. The grid is still filled for position 0.
            If m_indici_rimesse.Count = 1 Then
                nothing_Label.Visible = False
                selezione_Label.Visible = False
                prev_Button.Visible = False
                next_Button.Visible = False

            Else
                nothing_Label.Visible = False
                selezione_Label.Visible = True
                prev_Button.Visible = True
                next_Button.Visible = True
                prev_Button.Enabled = True
                next_Button.Enabled = True
                ' Both buttons are enabled first and then disabled at the ends. With three
                ' entries, prev is off at position 0 and next is off at position 2.
                If m_indice_corrente = 0 Then
                    prev_Button.Enabled = False
                End If
                If m_indice_corrente = m_indici_rimesse.Count - 1 Then
                    next_Button.Enabled = False
                End If

            End If

            ' The grid is filled for the entry index stored at the current position, not for the
            ' position itself, and m_tipo_valuta is the value set just above.
            m_ricalcolatore.Aggiorna_Griglia_Dettagli_Rimesse(dettagli_DataGridView, _
                                                              m_tipo_valuta, _
                                                              m_indici_rimesse.Item(m_indice_corrente))
            '
            '
            ' rinfresca i datagrid
            '
            RefreshDatagrids(dettagli_DataGridView, False)
        End If
    End Sub


    Private Sub dettagli_DataGridView_CellFormatting(ByVal sender As Object, _
                                                    ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs _
                                                    ) Handles dettagli_DataGridView.CellFormatting

        ' Formatting uses m_tipo_valuta, so it follows the currency of the quarter or the euro
        ' default.
        calcolatore_banca.DataGrid_CellFormatting(Me.dettagli_DataGridView, m_tipo_valuta, sender, e)
        Exit Sub

    End Sub

    Private Sub dettagli_DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dettagli_DataGridView.CellMouseEnter

        ' Uses the same currency value as the formatting handler.
        calcolatore_banca.DataGrid_CellMouseEnter(Me.dettagli_DataGridView, m_tipo_valuta, sender, e)

    End Sub

    Private Sub NomeConto_Label_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NomeConto_Label.DoubleClick

        ' Opened modally. A form shown with ShowDialog is not disposed on close, so it is disposed
        ' explicitly after it returns.
        Dim nuova_nota As New Form_nota_conto(m_conto)
        nuova_nota.ShowDialog()
        nuova_nota.Dispose()
    End Sub

End Class
