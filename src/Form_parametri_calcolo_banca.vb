' Lets the user edit three bank calculation parameters: the creditor threshold date, whether
' creditor variation is capitalised, and a zero-or-one day value-date offset. On load,
' Aggiorna_controlli copies the values from m_calcolatore.parametri into the controls and clears
' the modified flag. The change handlers set that flag, and OK commits through committ_data only
' when it is set. If the user closes the form any other way after making changes, a warning says
' the edits were lost.
Imports CGService

Public Class Form_parametri_calcolo_banca

#Region "DATI PRIVATI"
    Private m_conto As dati_conto
    Private m_calcolatore As calcolatore_banca
    Private m_RIcalcolatore As ricalcolatore
    Private m_creditori_datePicker_date As Date
    Private m_modified_controls As Boolean = False
    ''' <summary>
    ''' Stays True unless the form is closing through OK, so only the other ways of closing show the
    ''' lost-changes warning.
    ''' </summary>
    Private forced_closure As Boolean = True

#End Region

    Public Sub New(ByVal l_calcolatore As calcolatore_banca, ByVal l_conto As dati_conto, ByVal l_RIcalcolatore As ricalcolatore)
        MyBase.new()

        'gli argomenti variabili contengono l'agente contabile e il nodo ex-banca passato come parametro

        m_conto = l_conto
        m_calcolatore = l_calcolatore
        m_RIcalcolatore = l_RIcalcolatore

        InitializeComponent()

        ' The range is set after InitializeComponent because the controls only exist from then on;
        ' every parameter date later assigned to Value must fall inside it.
        soglia_creditori_DateTimePicker.MinDate = New Date(1900, 1, 1)
        soglia_creditori_DateTimePicker.MaxDate = New Date(2100, 12, 31)
    End Sub

    Private Sub Form_trimestre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "Parametri di calcolo bancario" & CalcolaNomeIntestazione(True)
        ' Reset on every load so the warning applies again if the same instance is shown again.
        forced_closure = True
        Aggiorna_controlli()
    End Sub

    Private Sub Form_trimestre_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing And forced_closure Then
            If modified_controls() Then
                MsgBox("Le ultime modifche inserite sono andate perse.", MsgBoxStyle.Exclamation, MSG0x0000)
            End If
        End If
    End Sub

    Private Sub Button_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_OK.Click
        If modified_controls() Then
            If Not committ_data() Then
                MsgBox("L'aggiornamento dei dati inseriti non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
            End If
        End If
        ' Cleared even when the commit reports failure, so closing from OK never shows the
        ' lost-changes warning as well.
        forced_closure = False
        Me.Close()
    End Sub

    Private Function modified_controls() As Boolean
        Return m_modified_controls
    End Function

    Private Sub Aggiorna_controlli()
        ' Assigning Checked below raises the CheckedChanged handlers, which set the flag, so it is
        ' cleared again at the end.
        m_modified_controls = False

        soglia_creditori_DateTimePicker.Value = m_calcolatore.parametri.soglia_passaggio_creditori
        ' This is the baseline that the Leave handler compares against, so simply loading the
        ' value does not count as a change.
        m_creditori_datePicker_date = soglia_creditori_DateTimePicker.Value

        banca_capital_var_creditori_CheckBox.Checked = m_calcolatore.parametri.capital_variazione_creditori
        ' Any stored offset other than zero shows as the day-after option; committing then writes
        ' 1, so a stored 2 would be saved back as 1.
        If m_calcolatore.parametri.offset_decorrenza = 0 Then
            stesso_giorno_RadioButton.Checked = True
            giorno_dopo_RadioButton.Checked = False
        Else
            stesso_giorno_RadioButton.Checked = False
            giorno_dopo_RadioButton.Checked = True
        End If
        m_modified_controls = False
    End Sub

    Private Function committ_data() As Boolean
        Dim l_offset As Integer
        Form_principale.FILE_SAVED = False

        If stesso_giorno_RadioButton.Checked Then
            l_offset = 0
        Else
            l_offset = 1
        End If

        'MODIFICA VERSIONE 2.5!!!
        m_calcolatore.IsCalcolato = False
        ' Both calculators are marked as not calculated so that their results are computed again
        ' with the new parameters.
        m_RIcalcolatore.IsCalcolato = False

        'effettua l'aggiornamento
        m_calcolatore.parametri.CommittData(soglia_creditori_DateTimePicker.Value, banca_capital_var_creditori_CheckBox.Checked, l_offset)

        committ_data = True
    End Function

    Private Sub soglia_creditori_DateTimePicker_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles soglia_creditori_DateTimePicker.Leave
        Dim new_anno As Integer
        Dim new_trimestre As Byte

        ' This runs on Leave rather than on every value change, so the snapping below happens
        ' once, when focus leaves the picker.
        If soglia_creditori_DateTimePicker.Value <> m_creditori_datePicker_date Then
            dati_trimestre.trova_trimestre_solare(soglia_creditori_DateTimePicker.Value, new_anno, new_trimestre)
            ' A date is kept only if it equals the quarter end that dati_trimestre gives for the
            ' year and quarter containing it; otherwise it is replaced by that date.
            If soglia_creditori_DateTimePicker.Value <> dati_trimestre.data_fine_solare(new_anno, new_trimestre) Then
                'ho spostato la data di passaggio creditori in una data che non corrisponde con l'inizio o la
                'fine di un trimestre solare
                soglia_creditori_DateTimePicker.Value = dati_trimestre.data_fine_solare(new_anno, new_trimestre)
                MsgBox("Non coincidendo con la data di fine trimestre, la data di passaggio è stata spostata al " & soglia_creditori_DateTimePicker.Value.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Exclamation, MSG0x0000)
            End If
            ' The baseline moves to the new value, so leaving the picker again without changing it
            ' does not set the flag again.
            m_creditori_datePicker_date = soglia_creditori_DateTimePicker.Value
            m_modified_controls = True
        End If
    End Sub

    Private Sub banca_capital_var_creditori_CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles banca_capital_var_creditori_CheckBox.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub stesso_giorno_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stesso_giorno_RadioButton.CheckedChanged
        m_modified_controls = True
    End Sub

    Private Sub giorno_dopo_RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles giorno_dopo_RadioButton.CheckedChanged
        m_modified_controls = True
    End Sub
End Class
