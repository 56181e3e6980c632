Imports System.ComponentModel

Public Class gestore_valuta_TextBox
    ''' <summary>
    ''' Wraps an existing TextBox. It parses and formats money in lire or euro and keeps the figure
    ''' as a Long.
    ''' </summary>
    Private WithEvents m_TextBox As TextBox     'il controllo TextBox standard

    ''' <summary>
    ''' In lire mode m_value is whole lire. In euro mode Validating stores euro times 10^6, so 12.5
    ''' euro is 12500000.
    ''' </summary>
    Private m_value As Long                     'valore gestito in Lire. NB: attenzione se si cambia questo!!
    ''' <summary>
    ''' 255 means not bound yet: formatting, setting value and validation throw until Bind is
    ''' called.
    ''' </summary>
    Private m_tipo_valuta As Byte               '0 = Lire; 1 = euro. Inizializzato a 255.
    Private m_read_only As Boolean
    ''' <summary>
    ''' Set only when validation changes the value. Setting value, Bind, Show and Hide clear it.
    ''' </summary>
    Private m_modified_controls As Boolean
    Private m_tooltip As ToolTip

    Private m_KeyDown_forced_comma As Boolean
    Private m_KeyDown_forced_tab As Boolean
    Private m_KeyDown_forced_esc As Boolean

    Public ReadOnly Property modified_controls() As Boolean
        Get
            Return Me.m_modified_controls
        End Get
    End Property

    Public ReadOnly Property formattedValue() As String
        Get
            Return Me.m_TextBox.Text
        End Get
    End Property

    Public Property value() As Long
        Get
            Return Me.m_value
        End Get
        Set(ByVal value As Long)
            Me.m_value = value
            ' A value set from code does not count as a user change.
            Me.m_modified_controls = False

            Me.TextBox_Formatting(Me.m_value)
        End Set
    End Property

    Public Sub New(ByVal l_TextBox As TextBox, Optional ByVal l_tooltip As ToolTip = Nothing)
        If IsNothing(l_TextBox) Then
            Throw New MissingMemberException("gestore_valuta_TextBox.New(): the TextBox argument can't be Nothing.")
        End If

        Me.m_TextBox = l_TextBox
        Me.m_value = 0
        Me.m_tipo_valuta = 255
        Me.m_tooltip = l_tooltip
    End Sub

    Public Sub Hide()
        Me.m_TextBox.Hide()
        Me.m_modified_controls = False
    End Sub

    Public Sub Show()
        Me.m_modified_controls = False
        Me.m_TextBox.Show()
    End Sub

    Public Sub Bind(ByVal l_tipo_valuta As Byte, ByVal read_only_flag As Boolean)
        ' The conversion uses the old currency, so it must run before m_tipo_valuta is
        ' overwritten. The first Bind, from 255, converts nothing, and binding to the same
        ' currency leaves the value alone.
        If Me.m_tipo_valuta = VALUTA_LIRE And l_tipo_valuta = VALUTA_EURO Then
            riga_movimenti.Converti_Lira2Euro(Me.m_value)
        ElseIf Me.m_tipo_valuta = VALUTA_EURO And l_tipo_valuta = VALUTA_LIRE Then
            riga_movimenti.Converti_Euro2Lira(Me.m_value)
        End If

        Me.m_tipo_valuta = l_tipo_valuta
        Me.m_read_only = read_only_flag

        With Me.m_TextBox
            .AllowDrop = True
            .Multiline = False
            .ReadOnly = Me.m_read_only
        End With

        ' The text is rebuilt from m_value, so any half-typed entry is discarded.
        Me.TextBox_Formatting(Me.m_value)
        Me.m_modified_controls = False
    End Sub

    Private Sub TextBox_Formatting(ByVal value As Long)
        If Me.m_tipo_valuta = VALUTA_LIRE Then '0 = lire
            ' Lire show no decimals, with thousands grouped and a minus sign rather than
            ' parentheses for negatives.
            Me.m_TextBox.Text = FormatNumber(value.ToString, 0, TriState.True, TriState.False, TriState.True)
        ElseIf Me.m_tipo_valuta = VALUTA_EURO Then '1 = euro
            Me.m_TextBox.Text = FormatNumber(funzioni_generali.Scala_arrotonda_EURO(value).ToString, 2, TriState.True, TriState.False, TriState.True)
        Else
            Throw New MissingMemberException("gestore_valuta_TextBox.TextBox_Formatting(): Bind method must be called before at least once.")
        End If
    End Sub

    Private Sub m_TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TextBox.LostFocus
        '"forzatura REALE": sposta il focus sul DataGrid e LO MANTIENE (finchè non verrà fatto manualmente u
        'n focus su qualcosa d'altro)
        Try
            ' Moves the focus to the parent so the box is left. Any failure, such as a missing
            ' parent, is ignored.
            CType(sender, Control).Parent.Focus()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles m_TextBox.Validating
        Dim tmp_value_tot As Long
        Dim tmp_value_euro As Double
        Dim error_string As String = ""
        Dim error_flag As Boolean = False
        Dim local_text As String

        'se non si chiama bind prima di aver fatto gc, mi ritrovo in casini curiosi (eccezioni) durante la convalida.
        If (Not Me.m_tipo_valuta = VALUTA_LIRE) And (Not Me.m_tipo_valuta = VALUTA_EURO) Then
            ' Mono validates every child of a closing form, also a box that the form's mode leaves
            ' unbound (and hidden): it holds nothing to validate.
            If SU_MONO Then Exit Sub
            Throw New MissingMemberException("gestore_valuta_TextBox.TextBox_Validating(): Bind method must be called before at least once.")
        End If

        '------------------------
        'altri controlli: se la stringa digitata è vuota lascio stare: funzionerebbe male comunque.
        'se non sono stati mandati parametri esce senza far niente
        If IsNothing(e) Then Exit Sub

            e.Cancel = False
        Dim parse_flag As Boolean
            local_text = Trim(Me.m_TextBox.Text)
            ' Empty or blank text is accepted and leaves m_value unchanged.
            If Not String.IsNullOrEmpty(local_text) Then
                'protezione: se l'utente partendo da un default ne toglie una parte e poi prima che la riscriva je "ciappa na cosa" perchè ha cliccato su cancel di un messaggio box su toolbar => stringa vuota.
                Try
                    If Me.m_tipo_valuta = VALUTA_LIRE Then '0 = lire
                        ' No AllowDecimalPoint, so lire must be whole numbers. Separators follow
                        ' STILE_CULTURA.
                        parse_flag = Long.TryParse(local_text, Globalization.NumberStyles.AllowLeadingSign Or _
                                                       Globalization.NumberStyles.AllowLeadingWhite Or _
                                                       Globalization.NumberStyles.AllowThousands Or _
                                                       Globalization.NumberStyles.AllowTrailingWhite, _
                                                       STILE_CULTURA, tmp_value_tot)
                        If parse_flag = False OrElse Math.Abs(tmp_value_tot) > riga_movimenti.MAX_VALUE_LIRA Then
                            error_string = "Valore in Lire non corretto"
                            error_flag = True
                        End If
                    ElseIf Me.m_tipo_valuta = VALUTA_EURO Then '1 = euro
                        parse_flag = Double.TryParse(local_text, Globalization.NumberStyles.AllowDecimalPoint Or _
                                                       Globalization.NumberStyles.AllowLeadingSign Or _
                                                       Globalization.NumberStyles.AllowLeadingWhite Or _
                                                       Globalization.NumberStyles.AllowThousands Or _
                                                       Globalization.NumberStyles.AllowTrailingWhite, _
                                                        STILE_CULTURA, tmp_value_euro)
                        ' The euro amount is multiplied by 10^6 below. At this bound that gives
                        ' about 9.22E+18, the top of the Long range.
                        If parse_flag = False OrElse Math.Abs(tmp_value_euro) > riga_movimenti.MAX_VALUE_EURO Then
                            error_string = "Valore in Euro non corretto"
                            error_flag = True
                        End If
                    End If
                Catch ex As Exception
                    error_flag = True
                    error_string = "Errore di runtime nella conversione numerica del valore inserito."
                Finally
                    If error_flag Then
                        MsgBox(error_string, MsgBoxStyle.Critical, MSG0x0000)
                        ' Cancel keeps the focus in the box until a valid value is typed.
                        e.Cancel = True
                    Else
                        If Me.m_tipo_valuta = VALUTA_EURO Then '1 = euro
                            ' CLng rounds to the nearest millionth of a euro, e.g. 12.5 becomes
                            ' 12500000.
                            tmp_value_tot = CLng(tmp_value_euro * 10 ^ 6)
                        End If

                        ' The modified flag is raised only on a real change; retyping the same
                        ' amount leaves it off.
                        If Not Me.m_value = tmp_value_tot Then
                            Me.m_modified_controls = True
                            Me.m_value = tmp_value_tot
                        End If

                        ' Rewrites the text in the standard format, e.g. with grouped thousands
                        ' and two decimals in euro.
                        Me.TextBox_Formatting(Me.m_value)
                    End If
                End Try

            End If
       
    End Sub

    Private Sub TextBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TextBox.MouseEnter
        ' Shown only with the global switch on and a ToolTip passed to New.
        If variabili_globali.ABILITA_TOOLTIP_INSERIMENTO Then
            If IsNothing(Me.m_tooltip) Then Exit Sub

            Dim local_text As String
            Dim local_valore_euro As Double
            local_text = "Valuta formattata e mostrata: "
            If Me.m_TextBox.Text = "" Then
                local_text = local_text & "stringa vuota"
            Else
                local_text = local_text & Me.m_TextBox.Text
            End If

            local_text = local_text & ControlChars.Cr & "Valuta reale considerata: "
            If Me.m_tipo_valuta = VALUTA_LIRE Then '0 = lire
                local_text = local_text & Me.m_value.ToString
            Else
                ' Divides back by 10^6 to show euro. This branch is used for any mode other than
                ' lire.
                local_valore_euro = Me.m_value / 10 ^ 6
                local_text = local_text & local_valore_euro.ToString
            End If

            local_text = local_text & ControlChars.Cr & "Valuta sottostante elaborata: "
            If IsNothing(Me.m_value) Then
                local_text = local_text & "nothing"
            ElseIf Me.m_value.ToString = "" Then
                local_text = local_text & "stringa vuota"
            Else
                local_text = local_text & Me.m_value.ToString
            End If

            Me.m_tooltip.SetToolTip(Me.m_TextBox, local_text)
        End If
    End Sub

    '---------------------------
    'comportamento intelligente della casella a seconda del tasto premuto
    Private Sub m_TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_TextBox.PreviewKeyDown
        ' The flags are reset on every key, so they describe only the key being pressed now.
        Me.m_KeyDown_forced_comma = False
        Me.m_KeyDown_forced_tab = False
        Me.m_KeyDown_forced_esc = False

        'note distinguere a livello di preview KeyDown o di KeyDown non è possibile in alcun modo. Impediamo che la casella
        'digerisca alcune combinazioni con se stessa (invio, ad esempio, o ESC...)

        If e.KeyCode = Keys.Decimal Then
            ' The keypad decimal key is flagged so that KeyPress can replace its character with
            ' DECIMAL_SEPARATOR.
            Me.m_KeyDown_forced_comma = True
            'imponiamo qua un "finto" stato di tasto digerito
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Return Or e.KeyCode = Keys.Return Then
            ' IsInputKey makes the TextBox receive Return and Escape itself, instead of the form
            ' handling them as dialog keys.
            Me.m_KeyDown_forced_tab = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Escape Then
            Me.m_KeyDown_forced_esc = True
            e.IsInputKey = True
        End If
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TextBox.KeyDown
        If Me.m_KeyDown_forced_tab Or Me.m_KeyDown_forced_esc Then
            'quel "finto" stato di tasto digerito non digerito mi fa vedere che c'è stato un dato inserito...
            Try
                ' Moving the focus away triggers Validating. Escape does not restore the previous
                ' text; it leaves the box just as Return does.
                CType(sender, Control).Parent.Focus()
                e.Handled = True
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub m_TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_TextBox.KeyPress
        ' The replacement happens in either currency, since the condition does not depend on
        ' m_tipo_valuta.
        If Me.m_KeyDown_forced_comma And (Me.m_tipo_valuta = VALUTA_EURO Or True) Then
            e.KeyChar = Chr(DECIMAL_SEPARATOR)
        End If

        If Me.m_KeyDown_forced_tab Or Me.m_KeyDown_forced_esc Then
            ' Swallows the Return or Escape character so it is not inserted into the text.
            e.Handled = True
        End If
    End Sub
    '---------------------------

End Class
