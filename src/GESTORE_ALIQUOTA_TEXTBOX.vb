''' <summary>
''' Lets a WinForms TextBox edit a rate that is stored as a fraction but shown and typed as a
''' percentage with three decimals. Bind sets the read-only state and writes the initial text, and
''' setting value reformats the text and clears the modified flag, as Hide and Show also do. On
''' Validating, the typed percentage is parsed with STILE_CULTURA, must lie between 0 and 100, and
''' is stored divided by 100; modified_controls is raised only when the stored value actually
''' changes. Three flags set in PreviewKeyDown drive KeyDown and KeyPress: the keypad decimal key
''' becomes DECIMAL_SEPARATOR, while Enter and Escape move focus to the parent and swallow their
''' character.
''' </summary>
Public Class gestore_aliquota_TextBox

    Private WithEvents m_TextBox As TextBox
    Private m_value As Double
    Private m_read_only As Boolean
    ''' <summary>
    ''' Becomes true only in Validating when a different value is stored; the value setter, Bind,
    ''' Hide and Show reset it.
    ''' </summary>
    Private m_modified_controls As Boolean
    Private m_tooltip As ToolTip

    ''' <summary>
    ''' Cleared and set again on every PreviewKeyDown, so KeyDown and KeyPress read them for the
    ''' same keystroke only.
    ''' </summary>
    Private m_KeyDown_forced_comma As Boolean
    Private m_KeyDown_forced_tab As Boolean
    Private m_KeyDown_forced_esc As Boolean

    Public ReadOnly Property modified_controls() As Boolean
        Get
            modified_controls = m_modified_controls
        End Get


    End Property

    Public ReadOnly Property formattedValue() As String
        Get
            formattedValue = m_TextBox.Text
        End Get
    End Property

    Public Property value() As Double
        Get
            value = m_value
        End Get
        Set(ByVal val As Double)
            ' No range check is made here, unlike in Validating; 0.22 is displayed as 22 with
            ' three decimal digits.
            Me.m_value = val
            Me.m_modified_controls = False
            TextBox_Formatting(m_value)
        End Set
    End Property


    Sub New(ByVal l_TextBox As TextBox, Optional ByVal l_tooltip As ToolTip = Nothing)

        If IsNothing(l_TextBox) Then
            Throw New MissingMemberException("gestore_aliquota_TextBox.New(): the TextBox argument can't be Nothing.")
        End If

        m_TextBox = l_TextBox
        m_value = 0
        m_tooltip = l_tooltip

    End Sub


    Public Sub Hide()
        With m_TextBox
            .Hide()
        End With

        m_modified_controls = False
    End Sub

    Public Sub Show()

        m_modified_controls = False
        With m_TextBox
            .Show()
        End With

    End Sub

    Public Sub Bind(ByVal read_only_flag As Boolean)

        m_read_only = read_only_flag

        With m_TextBox
            .AllowDrop = True
            .Multiline = False
            .ReadOnly = m_read_only
        End With

        TextBox_Formatting(m_value)
        m_modified_controls = False

    End Sub

    Private Sub TextBox_Formatting(ByVal value As Double)

        ' Scales the fraction to a percentage and formats it with a leading zero, no parentheses
        ' for negatives, and digit grouping under the current culture, e.g. 0.0125 becomes 1.25
        ' with three decimals.
        m_TextBox.Text = FormatNumber((value * 100).ToString(), 3, TriState.True, TriState.False, TriState.True)

    End Sub

    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_TextBox.Validating

        Dim errore_value As Boolean
        Dim str_err_msg As String
        Dim str_formatted_txt As String

        str_err_msg = ""
        errore_value = False

        If IsNothing(e) Then
            Exit Sub
        End If

        e.Cancel = False


        Dim value As Double

        ' Blank text skips every check, so both the stored value and the text stay as they are.
        str_formatted_txt = Trim(m_TextBox.Text)

        If Not String.IsNullOrEmpty(str_formatted_txt) Then
            Try
                ' Thousands separators and exponents are not accepted; a failed parse leaves value
                ' at 0, so the range checks below cannot overwrite its message.
                If Not Double.TryParse(str_formatted_txt, Globalization.NumberStyles.AllowLeadingWhite Or _
                    Globalization.NumberStyles.AllowTrailingWhite Or _
                    Globalization.NumberStyles.AllowLeadingSign Or _
                    Globalization.NumberStyles.AllowDecimalPoint, STILE_CULTURA, value) Then
                    str_err_msg = "Valore aliquota non corretto"
                    errore_value = True
                End If
                If value < 0 Then
                    str_err_msg = "Valore negativo dell'aliquota non ammesso"
                    errore_value = True
                End If
                If value > 100 Then
                    str_err_msg = "Valore dell'aliquota eccedente il limite massimo consentito"
                    errore_value = True
                End If

            Catch ex As Exception
                errore_value = True
                str_err_msg = "Errore di runtime nella conversione numerica del valore inserito."

            Finally
                ' Cancelling keeps focus in the TextBox until the user enters an accepted value.
                If errore_value Then

                    MsgBox(str_err_msg, vbCritical, MSG0x0000)
                    e.Cancel = True

                ElseIf Me.m_value <> (value / 100) Then

                    ' Typing 7.5 stores 0.075, and the text is rewritten in canonical form.
                    m_modified_controls = True
                    m_value = (value / 100)
                    TextBox_Formatting(m_value)

                Else

                    ' When the value is unchanged, only the text is normalised, and the modified
                    ' flag is left as it was.
                    TextBox_Formatting(m_value)

                End If
            End Try

        End If

    End Sub

    Private Sub TextBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TextBox.MouseEnter
        If ABILITA_TOOLTIP_INSERIMENTO Then

            If IsNothing(m_tooltip) Then
                Exit Sub
            End If

            Dim tooltip_contents As String

            tooltip_contents = "Aliquota formattata e mostrata: "

            If (m_TextBox.Text = "") Then
                tooltip_contents = tooltip_contents + "stringa vuota"
            Else
                tooltip_contents = tooltip_contents + m_TextBox.Text
            End If

            tooltip_contents = tooltip_contents + vbCr + "Aliquota sottostante elaborata: "
            ' Shows the raw stored fraction rather than the percentage, so the two figures differ
            ' by a factor of 100.
            tooltip_contents = tooltip_contents + m_value.ToString

            m_tooltip.SetToolTip(m_TextBox, tooltip_contents)

        End If
    End Sub

    Private Sub m_TextBox_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles m_TextBox.PreviewKeyDown
        m_KeyDown_forced_comma = False
        m_KeyDown_forced_tab = False
        m_KeyDown_forced_esc = False

        If e.KeyCode = Keys.Decimal Then
            m_KeyDown_forced_comma = True
            ' Marking the key as input key routes it through KeyDown and KeyPress instead of
            ' letting the form treat it as a dialog key.
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
            m_KeyDown_forced_tab = True
            e.IsInputKey = True
        ElseIf e.KeyCode = Keys.Escape Then
            m_KeyDown_forced_esc = True
            e.IsInputKey = True
        End If
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_TextBox.KeyDown
        Dim m_ctrl As Control

        ' Focusing the parent makes the TextBox lose focus, which is where Validating normally
        ' runs; Escape takes the same path as Enter, and nothing here restores the previous text.
        If m_KeyDown_forced_tab Or m_KeyDown_forced_esc Then
            Try
                m_ctrl = DirectCast(sender, Control)

                m_ctrl.Parent.Focus()
                e.Handled = True
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub m_TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_TextBox.KeyPress

        If m_KeyDown_forced_comma Then
            ' Whatever character the keyboard layout gives for the keypad key is replaced, so it
            ' always inserts DECIMAL_SEPARATOR.
            e.KeyChar = Chr(DECIMAL_SEPARATOR)
        End If
        If m_KeyDown_forced_tab OrElse m_KeyDown_forced_esc Then
            ' Drops the Enter or Escape character so it is not inserted into the single-line text.
            e.Handled = True
        End If

    End Sub
End Class
