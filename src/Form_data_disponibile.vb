' Shows one drop-down list per movement description so the user can pick an availability-date
' option for each, laid out in columns of at most nine rows. Load builds a label and a combo per
' description, reads each starting choice from the shared array PARAMETRI_DATA_DISPONIBILE and
' keeps a copy in m_old_parametri. FormClosing writes the chosen indexes back by position and
' marks the account as not updated if any choice changed. The order of m_lista_combo links the two
' handlers, so Load must have filled it before the form closes.
Imports CGService


Public Class Form_data_disponibile

    ''' <summary>
    ''' Layout sizes in pixels: one row takes 13 + 21 + 2 + 30 = 66 pixels of height, and one column
    ''' takes 190 + 50 = 240 pixels of width.
    ''' </summary>
    Private Const MAX_ROWS = 9
    Private Const X_STEP = 50
    Private Const INI_POS_X = 20
    Private Const INI_POS_Y = 20
    Private Const LABEL_HEIGHT = 13
    Private Const COMBO_HEIGHT = 21
    Private Const COMBO_LABEL_DIST = 2
    Private Const Y_STEP = 30

    Private m_lista_combo As List(Of ComboBox)
    Private m_conto As dati_conto

    ''' <summary>
    ''' Holds the choices as they were at load time, indexed by combo position, so closing can tell
    ''' whether anything changed.
    ''' </summary>
    Private m_old_parametri() As tipo_data_disponibilità

    Public Sub New(ByVal l_conto As dati_conto)
        m_conto = l_conto

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub Form_data_disponibile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim r_cont As Integer
        Dim r_combo As ComboBox
        Dim r_modificato As Boolean

        r_cont = 0

        r_modificato = False

        For Each r_combo In m_lista_combo
            ' Position r_cont matches r_conta in Load, because the combos were added to the list
            ' in the same order as the descriptions.
            PARAMETRI_DATA_DISPONIBILE(r_cont) = r_combo.SelectedIndex
            If PARAMETRI_DATA_DISPONIBILE(r_cont) <> m_old_parametri(r_cont) Then
                r_modificato = True
            End If

            r_cont = r_cont + 1

            r_combo.Dispose()
            r_combo = Nothing

            System.Windows.Forms.Application.DoEvents()
        Next

        ' The account is forced to not updated only when at least one index differs, so closing
        ' without changes leaves it as it was.
        If r_modificato = True Then
            m_conto.ForzaNonAggiornato()
        End If


        If IsNothing(m_lista_combo) = False Then
            If m_lista_combo.Count > 0 Then
                m_lista_combo.Clear()
            End If

            m_lista_combo = Nothing
        End If

    End Sub

    Private Sub Form_data_disponibile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim r_elenco_voci_disp As Array,
            r_label As Label,
            r_combo_data_disponibilità As ComboBox

        Dim r_num_colonne As Integer
        Dim r_num_righe As Integer
        Dim r_src As Object

        Dim r_pos_x As Integer
        Dim r_pos_y As Integer

        Dim r_lower, r_upper, r_conta As Integer

        Me.Text = "Modifica opzioni data disponibilità"

        m_lista_combo = New List(Of ComboBox)

        r_elenco_voci_disp = riga_movimenti.elenco_descrizioni()

        r_lower = r_elenco_voci_disp.GetLowerBound(0)
        r_upper = r_elenco_voci_disp.GetUpperBound(0)

        ReDim m_old_parametri(r_upper)

        ' r_pos_y is used as the horizontal coordinate and r_pos_x as the vertical one, as the
        ' Point calls below show.
        r_pos_y = INI_POS_X
        r_conta = 0
        r_num_colonne = 1
        r_num_righe = 1

        For Each r_src In r_elenco_voci_disp
            ' The tenth item starts a new column, 240 pixels further right and back at the top.
            If r_num_righe > MAX_ROWS Then
                'aumenta # colonne
                r_num_colonne = r_num_colonne + 1
                r_num_righe = 1
                r_pos_y = r_pos_y + (190 + X_STEP)
                r_pos_x = INI_POS_X

            Else

                ' For example, row 3 sits at 20 + 2 * 66 = 152.
                r_pos_x = INI_POS_X + ((r_num_righe - 1) * (LABEL_HEIGHT + COMBO_HEIGHT + COMBO_LABEL_DIST + Y_STEP))

            End If

            r_label = New Label
            r_label.ForeColor = Color.White
            r_label.BackColor = Color.Transparent
            r_label.Text = r_src.ToString

            r_label.Size = New System.Drawing.Size(190, LABEL_HEIGHT)
            r_label.Location = New System.Drawing.Point(r_pos_y, r_pos_x)
            r_label.TabIndex = 100 + r_conta

            Me.Controls.Add(r_label)

            r_combo_data_disponibilità = New ComboBox()

            For Each r_str In riga_movimenti.elenco_data_disponibilità()
                r_combo_data_disponibilità.Items.Add(r_str)
            Next

            r_combo_data_disponibilità.SelectedIndex = PARAMETRI_DATA_DISPONIBILE(r_conta)
            m_old_parametri(r_conta) = PARAMETRI_DATA_DISPONIBILE(r_conta)
            r_combo_data_disponibilità.ForeColor = Color.Black
            r_combo_data_disponibilità.BackColor = Color.White
            r_combo_data_disponibilità.DropDownStyle = ComboBoxStyle.DropDownList
            r_combo_data_disponibilità.FormattingEnabled = True
            r_combo_data_disponibilità.TabIndex = r_conta

            r_combo_data_disponibilità.Size = New System.Drawing.Size(190, COMBO_HEIGHT)
            ' The combo sits 15 pixels below the top of its label, just under the 13-pixel label.
            r_combo_data_disponibilità.Location = New System.Drawing.Point(r_pos_y, r_pos_x + LABEL_HEIGHT + COMBO_LABEL_DIST)
            Me.Controls.Add(r_combo_data_disponibilità)
            m_lista_combo.Add(r_combo_data_disponibilità)
            r_combo_data_disponibilità = Nothing

            r_num_righe = r_num_righe + 1
            r_conta = r_conta + 1
        Next

        ' With several columns the tallest column has MAX_ROWS rows; with one column the counter
        ' ends one past the last row.
        If r_num_colonne > 1 Then
            r_num_righe = MAX_ROWS
        Else
            r_num_righe = r_num_righe - 1
        End If

        ' For example, four items in one column give 4 * 66 - 30 + 40 + 40 = 314, capped at the
        ' screen height minus 40, with AutoScroll showing the rest.
        Me.Height = Math.Min(((LABEL_HEIGHT + COMBO_HEIGHT + COMBO_LABEL_DIST + Y_STEP) * r_num_righe) - Y_STEP + (INI_POS_X + INI_POS_Y) + 40, Screen.PrimaryScreen.Bounds.Height - 40)
        ' For example, two columns give 2 * 240 - 50 + 40 + 10 = 480.
        Me.Width = Math.Min(((190 + X_STEP) * r_num_colonne) - X_STEP + (INI_POS_X + INI_POS_Y) + 10, Screen.PrimaryScreen.Bounds.Width - 40)
        Me.AutoSize = False
        Me.AutoScroll = True
        Me.AutoScrollMargin = New System.Drawing.Size(20, 20)
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = Windows.Forms.FormStartPosition.Manual
        ' Centres the form on the primary screen, then raises it by 10 pixels.
        Me.Location = New System.Drawing.Point(CInt((Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2), CInt((Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2) - 10)

    End Sub

End Class
