' Loads, saves and confirms project data for the current bank account, and handles the buttons of
' the banking sub-menu. inner_open first offers to save unsaved work through inner_save, then
' resets the project and reads either a full project file or a movements/competences sequence.
' While it reads, it writes problems to a log file beside the data, keeps that log only if entries
' were added, and can then rebuild the account's initial balances. inner_save writes a "VERSIONE
' 6.0" header and then the same sections, in the same order, that inner_open reads back.
' FILE_SAVED is set only by a successful save, and inner_open and inner_exit check it after
' calling inner_save to decide whether to continue.
Partial Public Class Form_principale
    Inherits System.Windows.Forms.Form


#Region "Gestione del sotto-menu bancario"

    'Struttura che racchiude le principali informazioni relative al conto corrente dell'utente

    ' Calcolatore delle competenze addebitate dalla banca

    ' Calcolatore delle competenze secondo il metodo dell'enucleazione

    ' Flag che caratterizza lo stato attuale del file contenente i dati del progetto


    Private Sub inner_open(Optional ByVal filename As String = "")

        Dim versione_file As TIPO_VERSIONE_FILE = TIPO_VERSIONE_FILE.DEVELOPMENT

        Dim result As DialogResult
        Dim pos_punto As Integer

        Dim filename_cmp As String
        Dim pos_punto_cmp As Integer
        Dim istream_cmp As IO.StreamReader
        Dim is_cmp_file As Boolean

        Dim filename_mvn As String
        Dim pos_punto_mvn As Integer
        Dim istream_mvn As IO.StreamReader
        Dim is_mvn_seq_file As Boolean

        Dim parent_path As String

        Dim istream As IO.StreamReader = Nothing
        Dim line As String
        Dim ostream_error_log As IO.StreamWriter = Nothing
        Dim filename_log As String = ""

        Dim is_mvn_file As Boolean
        Dim ret_val As Boolean

        Dim first_bar_pos As Long = 0
        Dim msg_res As MsgBoxResult

        Dim competenze_caricate As Boolean = False

        ' Panels stay disabled for the whole operation, and every return path below calls
        ' Enable_panels again.
        Disable_panels()

        ' The save prompt appears only when the project has at least one allocated quarter and
        ' FILE_SAVED is False. An empty project is replaced without asking.
        If m_conto_banca.get_trimestri_allocati.Count > 0 Then
            If Not FILE_SAVED Then
                ' OkCancel (1) plus AbortRetryIgnore (2) add up to the YesNoCancel button set, so
                ' the answer is checked against Cancel and Yes. No goes on without saving.
                msg_res = MsgBox("Salvare le modifiche al progetto corrente (" + CalcolaNomeIntestazione(False) + ")?" + vbCrLf + vbCrLf + _
                    "Premere 'Si' per salvare il progetto corrente prima di procedere all'apertura. Premere 'No' per procedere all'apertura senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'operazione di apertura e rimanere sul progetto corrente." _
                    , MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical, MSG0x0000)
                If msg_res = MsgBoxResult.Cancel Then
                    Enable_panels()
                    Return
                Else
                    If msg_res = MsgBoxResult.Yes Then
                        inner_save()
                        ' A save that did not complete keeps the current project.
                        If Not FILE_SAVED Then Return
                        ' inner_save ends by enabling the panels, so they are disabled again
                        ' before the open continues.
                        Disable_panels()
                    End If
                End If
            End If
        End If


        ' The filter positions decide how the file is read: 1 and 2 are project files, 3 and 4
        ' movement sequences, 5 and 6 competence sequences, and 7 is read as a project file.
        OpenFileDialog.Filter = "Dati progetto (*.prj)|*.prj|" + "File di testo (*.txt)|*.txt|" + "Sequenza movimenti (*.mvn)|*.mvn|" + "Sequenza movimenti (*.txt)|*.txt|" + "Sequenza competenze (*.cmp)|*.cmp|" + "Sequenza competenze (*.txt)|*.txt|" + "Tutti i file (*.*)|*.*"
        OpenFileDialog.FilterIndex = 1
        OpenFileDialog.RestoreDirectory = True
        OpenFileDialog.FileName = ""

        Try

            ' When a file name is passed in, no dialog is shown and the filter index comes from
            ' the extension. For "conto.CMP", InStrRev finds the dot, Right returns "CMP", and the
            ' case-insensitive compare picks index 5. A ".txt" name always picks index 2, so it is
            ' read as a project file.
            If Not String.IsNullOrEmpty(filename) Then

                ' Setting result to Ok lets a passed-in name take the same path as a dialog
                ' choice. DialogResult.OK and MsgBoxResult.Ok share the numeric value 1.
                result = MsgBoxResult.Ok

                pos_punto = InStrRev(filename, ".")

                If pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "mvn", True) = 0 Then
                    OpenFileDialog.FilterIndex = 3
                ElseIf pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "cmp", True) = 0 Then
                    OpenFileDialog.FilterIndex = 5
                ElseIf pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "txt", True) = 0 Then
                    OpenFileDialog.FilterIndex = 2
                ElseIf pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "prj", True) = 0 Then
                    OpenFileDialog.FilterIndex = 1
                Else
                    OpenFileDialog.FilterIndex = 7
                End If
            Else
                result = OpenFileDialog.ShowDialog()
                filename = OpenFileDialog.FileName
            End If


            If result = MsgBoxResult.Ok Then

                ' The current project is cleared only once a file has been chosen.
                inner_reset()

                Abilita_cursore_attesa()

                ' The directory and file name set here are used to name the log file and to build
                ' the window title through CalcolaNomeIntestazione.
                parent_path = My.Computer.FileSystem.GetParentPath(filename)
                NOME_DIRECTORY_CORRENTE = parent_path.TrimEnd("\")
                NOME_FILE_CORRENTE = My.Computer.FileSystem.GetName(filename)

                filename_log = Genera_nome_file(NOME_DIRECTORY_CORRENTE, NOME_FILE_CORRENTE, "CARICAMENTO", "txt")

                ' The log is overwritten, not appended. Its first line is always this header, and
                ' the success path later treats any second line as a reported exception.
                ostream_error_log = My.Computer.FileSystem.OpenTextFileWriter(filename_log, False)
                If Not IsNothing(ostream_error_log) Then
                    ostream_error_log.WriteLine(Date.Now.ToString + ": log errori/eccezioni generate dal caricamento del file '" + filename + "'")
                End If


                pos_punto = InStrRev(filename, ".")

                istream = My.Computer.FileSystem.OpenTextFileReader(filename)

                ' Filter indexes 1, 2 and 7 take the project-file path.
                If OpenFileDialog.FilterIndex < 3 OrElse OpenFileDialog.FilterIndex > 6 Then

                    ' The flag passed as is_mvn_file is True only when the extension is "prj",
                    ' compared case-insensitively.
                    If pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "prj", True) = 0 Then
                        is_mvn_file = True
                    Else
                        is_mvn_file = False
                    End If

                    line = ""

                    If Not IsNothing(istream) Then
                        ' The first line is read only to detect the version header. On an empty
                        ' file ReadLine returns Nothing and Trim throws, which ends in the
                        ' runtime-error message in the Catch block.
                        line = istream.ReadLine().Trim()
                    End If

                    ' A String compared with Nothing using <> treats Nothing as an empty string,
                    ' so a blank first line also fails every version test.
                    If line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 1.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_1
                    ElseIf line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 2.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_2
                    ElseIf line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 3.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_3
                    ElseIf line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 4.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_4
                    ElseIf line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 5.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_5
                    ElseIf line <> Nothing AndAlso String.Compare(line.Trim(), "VERSIONE 6.0", True) = 0 Then
                        versione_file = TIPO_VERSIONE_FILE.VERSIONE_6
                    Else
                        ' A first line containing "VERSIONE" that is not one of the six known
                        ' headers stops the load. A first line without that word is loaded as
                        ' DEVELOPMENT. For example, "VERSIONE 7.0" stops the load, while a data
                        ' line goes on as DEVELOPMENT.
                        If line <> Nothing AndAlso InStr(line.Trim(), "VERSIONE", CompareMethod.Text) > 0 Then
                            If Not IsNothing(ostream_error_log) Then
                                ostream_error_log.WriteLine(vbTab + "Versione del file non riconosciuta (" + line + ")")
                                ostream_error_log.Close()
                            End If
                            ' inner_reset has already run at this point, so stopping here leaves
                            ' the project empty rather than restoring the previous one.
                            istream.Close()
                            Ripristina_cursore()
                            MsgBox("Il caricamento dei dati del progetto non è andato a buon fine, controllare il file " & filename_log, MsgBoxStyle.Critical, MSG0x0000)
                            Enable_panels()
                            Return
                        Else
                            versione_file = TIPO_VERSIONE_FILE.DEVELOPMENT
                        End If

                    End If


                    If Not IsNothing(istream) Then
                        istream.Close()
                    End If
                    ' The file is reopened so the loaders read it from its first line. The version
                    ' line is not skipped here.
                    istream = My.Computer.FileSystem.OpenTextFileReader(filename)

                    ' The loaders share one stream and read it in sequence, so this order must
                    ' match the order used by inner_save. AndAlso skips the remaining loaders
                    ' after the first one that returns False. first_bar_pos is passed to every
                    ' loader.
                    ret_val = m_conto_banca.Load(istream, versione_file, is_mvn_file, ostream_error_log, first_bar_pos) AndAlso m_calcolatore_banca.parametri.Load(istream, versione_file, is_mvn_file, ostream_error_log, first_bar_pos) AndAlso m_ricalcolatore.parametri.Load(istream, versione_file, is_mvn_file, ostream_error_log, first_bar_pos)

                    ' The availability parameters are read only for versions from VERSIONE_3
                    ' onward in the enum order, and only if the earlier loaders succeeded.
                    If versione_file >= TIPO_VERSIONE_FILE.VERSIONE_3 Then

                        If ret_val Then
                            ret_val = riga_movimenti.Carica_Parametri_Disponibilità(istream, versione_file, is_mvn_file, ostream_error_log, first_bar_pos)
                        End If

                    End If


                    Ripristina_cursore()

                Else

                    ' For movement sequences, is_mvn_file is True for a ".mvn" extension and False
                    ' otherwise, for example a ".txt" file chosen under index 4.
                    If OpenFileDialog.FilterIndex = 3 OrElse OpenFileDialog.FilterIndex = 4 Then

                        If pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "mvn", True) = 0 Then
                            is_mvn_file = True
                        Else
                            is_mvn_file = False
                        End If

                        ' The first sequence in this call is loaded with True as the third
                        ' argument. The optional second sequence below is loaded with False.
                        ret_val = m_conto_banca.Load_sequenza_movimenti(istream, is_mvn_file, True, ostream_error_log)

                        ' competenze_caricate records whether a movement sequence loaded
                        ' successfully. Only then is the user later offered the automatic update
                        ' of initial balances.
                        competenze_caricate = ret_val

                        Ripristina_cursore()

                        If ret_val Then

                            If MsgBox("Vuoi caricare anche la sequenza delle competenze?" + vbCrLf + "(riservato agli Istituti di Credito che utilizzano il software)", MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Yes Then

                                ' The filter is replaced, so index 1 now means ".cmp" for this
                                ' second dialog only.
                                OpenFileDialog.Filter = "Sequenza competenze (*.cmp)|*.cmp|" + "Sequenza competenze (*.txt)|*.txt|" + "Tutti i file (*.*)|*.*"
                                OpenFileDialog.FilterIndex = 1
                                OpenFileDialog.RestoreDirectory = True
                                OpenFileDialog.FileName = ""

                                result = OpenFileDialog.ShowDialog()
                                filename_cmp = OpenFileDialog.FileName

                                ' If this dialog is cancelled, ret_val keeps the result of the
                                ' movement load.
                                If result = MsgBoxResult.Ok Then

                                    Abilita_cursore_attesa()

                                    pos_punto_cmp = InStrRev(filename_cmp, ".")

                                    istream_cmp = My.Computer.FileSystem.OpenTextFileReader(filename_cmp)

                                    If pos_punto_cmp > 0 AndAlso String.Compare(Strings.Right(filename_cmp, Len(filename_cmp) - pos_punto_cmp), "cmp", True) = 0 Then
                                        is_cmp_file = True
                                    Else
                                        is_cmp_file = False
                                    End If

                                    ' Finally closes the competence stream even if the loader
                                    ' throws. The exception then reaches the outer Catch. On
                                    ' success, ret_val becomes the result of the competence load.
                                    Try
                                        ret_val = m_conto_banca.Load_sequenza_competenze(istream_cmp, is_cmp_file, False, ostream_error_log)
                                    Finally
                                        istream_cmp.Close()
                                    End Try

                                    Ripristina_cursore()

                                End If

                            End If

                        End If

                    Else

                        ' Indexes 5 and 6 load a competence sequence first. The name is_mvn_file
                        ' is reused here to mean a ".cmp" extension.
                        If OpenFileDialog.FilterIndex = 5 OrElse OpenFileDialog.FilterIndex = 6 Then

                            If pos_punto > 0 AndAlso String.Compare(Strings.Right(filename, Len(filename) - pos_punto), "cmp", True) = 0 Then
                                is_mvn_file = True
                            Else
                                is_mvn_file = False
                            End If

                            ret_val = m_conto_banca.Load_sequenza_competenze(istream, is_mvn_file, True, ostream_error_log)

                            Ripristina_cursore()

                            If ret_val Then

                                If MsgBox("Vuoi caricare anche la sequenza dei movimenti?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Yes Then

                                    ' The filter is replaced again, so index 1 means ".mvn" for
                                    ' the follow-up movement dialog.
                                    OpenFileDialog.Filter = "Sequenza movimenti (*.mvn)|*.mvn|" + "Sequenza movimenti (*.txt)|*.txt|" + "Tutti i file (*.*)|*.*"
                                    OpenFileDialog.FilterIndex = 1
                                    OpenFileDialog.RestoreDirectory = True
                                    OpenFileDialog.FileName = ""

                                    result = OpenFileDialog.ShowDialog()
                                    filename_mvn = OpenFileDialog.FileName

                                    If result = MsgBoxResult.Ok Then

                                        Abilita_cursore_attesa()

                                        pos_punto_mvn = InStrRev(filename_mvn, ".")

                                        istream_mvn = My.Computer.FileSystem.OpenTextFileReader(filename_mvn)

                                        If pos_punto_mvn > 0 AndAlso String.Compare(Strings.Right(filename_mvn, Len(filename_mvn) - pos_punto_mvn), "mvn", True) = 0 Then
                                            is_mvn_seq_file = True
                                        Else
                                            is_mvn_seq_file = False
                                        End If

                                        Try
                                            ret_val = m_conto_banca.Load_sequenza_movimenti(istream_mvn, is_mvn_seq_file, False, ostream_error_log)
                                        Finally
                                            istream_mvn.Close()
                                        End Try
                                        ' When movements are loaded second, their result both
                                        ' replaces ret_val and decides whether the balance update
                                        ' is offered later.
                                        competenze_caricate = ret_val

                                        Ripristina_cursore()

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Else
                ' When the dialog is cancelled, nothing has been reset and no log has been opened,
                ' so the current project stays as it was.
                Enable_panels()
                Return
            End If

        Catch ex As Exception

            ' After an exception the streams are closed and the method returns without looking at
            ' ret_val or the log contents.
            If Not IsNothing(istream) Then
                istream.Close()
            End If

            If Not IsNothing(ostream_error_log) Then
                ostream_error_log.Close()
            End If

            Ripristina_cursore()
            MsgBox("Errore di runtime nel caricamento dei dati del progetto.", MsgBoxStyle.Critical, MSG0x0000)
            Enable_panels()

            Return

        End Try

        ' Both streams are closed before the log is read back, so everything written to it is on
        ' disk.
        If Not IsNothing(istream) Then
            istream.Close()
        End If

        If Not IsNothing(ostream_error_log) Then
            ostream_error_log.Close()
        End If

        If Not ret_val Then

            MsgBox("Il caricamento dei dati del progetto non è andato a buon fine, controllare il file " & filename_log, MsgBoxStyle.Critical, MSG0x0000)

        Else

            ' The log is read again to decide whether it is worth keeping. The first ReadLine
            ' returns the header and the second returns the first reported problem, or Nothing if
            ' there was none.
            If My.Computer.FileSystem.FileExists(filename_log) Then

                istream = My.Computer.FileSystem.OpenTextFileReader(filename_log)

                If Not IsNothing(istream) Then

                    line = istream.ReadLine()
                    line = istream.ReadLine()

                    istream.Close()

                    If Not IsNothing(line) Then

                        If MsgBox("Il caricamento dei dati del progetto è terminato con alcune eccezioni." + vbCrLf + _
                        vbCrLf + "Vuoi controllare ora il file " & filename_log, MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then
                            Visualizza_file(filename_log, True)
                        End If

                    Else
                        ' A log that holds only its header is deleted, so only loads that reported
                        ' something leave a log file behind.
                        My.Computer.FileSystem.DeleteFile(filename_log)
                    End If

                End If

                ' The year and quarter of the first allocated quarter become last_anno and
                ' last_quarto, which the insert and view buttons use as their starting quarter.
                Dim tri_alloc As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati

                If Not IsNothing(tri_alloc) AndAlso tri_alloc.Count > 0 Then
                    last_anno = tri_alloc(0).anno
                    last_quarto = tri_alloc(0).quarto
                    tri_alloc.Clear()
                End If

                tri_alloc = Nothing

                ' If the account is not consistent, AggiornaConto runs first.
                ' Aggiorna_saldi_iniziali runs only when the account was already consistent or the
                ' update succeeded, because of the AndAlso and the Else branch.
                If competenze_caricate AndAlso MsgBox("Vuoi aggiornare automaticamente il saldo iniziale di ciascun trimestre utilizzando le informazioni caricate dalla sequenza movimenti nel conto storico complessivo (il quale sarà aggiornato)?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, MSG0x0000) = MsgBoxResult.Ok Then

                    If Not m_conto_banca.IsConsistente() AndAlso Not m_conto_banca.AggiornaConto(True) Then
                        MsgBox("L'aggiornamento preventivo del conto storico complessivo non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MSG0x0000)
                    Else

                        If Not m_conto_banca.Aggiorna_saldi_iniziali() Then
                            MsgBox("L'aggiornamento automatico dei saldi iniziali non è andato a buon fine. Alcuni dati potrebbero essere andati persi.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MSG0x0000)
                        End If

                    End If

                End If

            End If

        End If

        Enable_panels()

        ' The title is rebuilt because NOME_FILE_CORRENTE may have changed during the open.
        Me.Text = My.Application.Info.Title + CalcolaNomeIntestazione(True)
    End Sub


    Private Sub inner_save()

        Dim ostream As IO.StreamWriter = Nothing

        Dim result As DialogResult
        Dim pos_punto As Integer
        Dim parent_path As String

        Dim is_prj_file As Boolean
        Dim ret_val As Boolean

        Disable_panels()

        ' The save dialog offers project and text formats. Only a ".prj" extension sets
        ' is_prj_file.
        SaveFileDialog.Filter = "Dati progetto (*.prj)|*.prj|" + "File di testo (*.txt)|*.txt|" + "Tutti i file (*.*)|*.*"
        SaveFileDialog.FilterIndex = 1
        SaveFileDialog.RestoreDirectory = True
        SaveFileDialog.FileName = ""

        Try

            ' If the dialog is cancelled or the save fails, FILE_SAVED keeps its earlier value.
            ' inner_open and inner_exit use that value to tell whether the save happened.
            result = SaveFileDialog.ShowDialog()

            If result = MsgBoxResult.Ok Then

                Abilita_cursore_attesa()

                parent_path = My.Computer.FileSystem.GetParentPath(SaveFileDialog.FileName)
                NOME_DIRECTORY_CORRENTE = parent_path.TrimEnd("\")
                NOME_FILE_CORRENTE = My.Computer.FileSystem.GetName(SaveFileDialog.FileName)

                ostream = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog.FileName, False)
                ' This header matches the newest version that inner_open recognises, so a saved
                ' file is always read back with the availability parameters included.
                ostream.WriteLine("VERSIONE 6.0")

                pos_punto = InStrRev(SaveFileDialog.FileName, ".")

                If pos_punto > 0 AndAlso String.Compare(Strings.Right(SaveFileDialog.FileName, Len(SaveFileDialog.FileName) - pos_punto), "prj", True) = 0 Then
                    is_prj_file = True
                Else
                    is_prj_file = False
                End If


                ' The save order matches the load chain in inner_open. AndAlso stops at the first
                ' section that returns False, which leaves the file holding only the sections
                ' written so far.
                ret_val = m_conto_banca.Save(ostream, is_prj_file) AndAlso m_calcolatore_banca.parametri.Save(ostream, is_prj_file) AndAlso m_ricalcolatore.parametri.Save(ostream, is_prj_file) AndAlso riga_movimenti.Salva_Parametri_Disponibilità(ostream, is_prj_file)


            Else
                Enable_panels()
                Return
            End If

        Catch ex As Exception

            ' After an exception the stream is closed and FILE_SAVED is left unchanged.
            If Not IsNothing(ostream) Then
                ostream.Close()
            End If

            Ripristina_cursore()
            MsgBox("Errore di runtime nel salvataggio dei dati del progetto.", MsgBoxStyle.Critical, MSG0x0000)
            Enable_panels()

            Return

        End Try

        If Not IsNothing(ostream) Then
            ostream.Close()
        End If

        Ripristina_cursore()

        If Not ret_val Then
            MsgBox("Il salvataggio dei dati del progetto non è andato a buon fine.", MsgBoxStyle.Critical, MSG0x0000)
        Else
            ' In this code, this is the only place that sets FILE_SAVED to True.
            FILE_SAVED = True
        End If

        Enable_panels()

        Me.Text = My.Application.Info.Title + CalcolaNomeIntestazione(True)
    End Sub


    ''' <summary>
    ''' Returns False when the user cancels, or answers Yes and the save does not complete; True
    ''' lets the caller exit.
    ''' </summary>
    Private Function inner_exit() As Boolean

        Dim msg_res As MsgBoxResult

        ' With no account object there is nothing to save, so the method lets the caller exit.
        If Not IsNothing(m_conto_banca) Then

            If m_conto_banca.get_trimestri_allocati.Count > 0 Then
                If Not FILE_SAVED Then
                    ' The buttons add up to YesNoCancel here too. A No answer exits without
                    ' saving.
                    msg_res = MsgBox("Salvare le modifiche al progetto corrente (" + CalcolaNomeIntestazione(False) + ")?" + vbCrLf + vbCrLf + _
                          "Premere 'Si' per salvare il progetto corrente prima di uscire. Premere 'No' per uscire senza salvare il progetto corrente. Premere 'Annulla' per interrompere l'uscita e rimanere sul progetto corrente.",
                     MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical, MSG0x0000)
                    If msg_res = MsgBoxResult.Cancel Then
                        Return False
                    Else
                        ' inner_save returns nothing, so after Yes FILE_SAVED tells whether the
                        ' save completed; if not, the exit is interrupted.
                        If msg_res = MsgBoxResult.Yes Then
                            inner_save()
                            If Not FILE_SAVED Then
                                Return False
                            End If
                        End If
                    End If
                End If
            End If

        End If

        ' Reached when the project is empty, already saved, saved successfully, or the user chose
        ' No.
        Return True

    End Function

    Private Sub Inserisci_trimestre_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Inserisci_trimestre_Button.Click

        ' All open views are closed before the modal insert dialog opens. The dialog starts from
        ' last_anno and last_quarto.
        Dispose_all_visuals()

        Dim form As New Form_inser_trimestre(m_conto_banca, last_anno, last_quarto)
        form.ShowDialog(Me)
        form.Dispose()
        form = Nothing

    End Sub

    Private Sub visualizza_trimestre_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizza_trimestre_Button.Click

        ' The loop below opens a view for the first allocated quarter that has no open
        ' Form_visual_trimestre, matching forms by year and quarter.
        Dim trimestri_allocati As List(Of dati_trimestre) = m_conto_banca.get_trimestri_allocati

        Dim visual_form As Form_visual_trimestre = Nothing
        ' exists starts as True, so with no allocated quarters the loop never runs and the code
        ' moves on to the next-quarter logic.
        Dim exists As Boolean = True

        Dim curr_trim As dati_trimestre


        For Each curr_trim In trimestri_allocati

            exists = False

            For Each curr_form As Form_visual_trimestre In m_lista_form_visual_trimestre

                If curr_trim.anno = curr_form.anno And curr_trim.quarto = curr_form.quarto Then
                    exists = True
                    Exit For
                End If

            Next

            If Not exists Then
                visual_form = New Form_visual_trimestre(m_conto_banca, curr_trim.anno, curr_trim.quarto)
                Exit For
            End If

        Next

        ' If every allocated quarter already has a view and at least one view is open, the method
        ' moves to the quarter after last_quarto. Quarter 2 becomes 3, and quarter 4 becomes
        ' quarter 1 of the next year. At year 2100, quarter 4 stays unchanged, so the same quarter
        ' is opened again.
        If exists And m_lista_form_visual_trimestre.Count > 0 Then

            If last_quarto < 4 Then
                last_quarto = CType(last_quarto + 1, Byte)
            Else
                If last_anno < 2100 Then
                    last_quarto = 1
                    last_anno += 1
                End If
            End If
        End If

        ' With no free allocated quarter, the view opens on last_anno and last_quarto. With no
        ' views open yet, these are used without being advanced.
        If IsNothing(visual_form) Then
            visual_form = New Form_visual_trimestre(m_conto_banca, last_anno, last_quarto)
        End If

        ' Each new view is added to m_lista_form_visual_trimestre, and the next click checks this
        ' list for duplicates.
        m_lista_form_visual_trimestre.Add(visual_form)
        visual_form.Show(Me)

    End Sub

    Private Sub visualizzazione_conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles visualizzazione_conto_Button.Click

        ' An inconsistent account must be updated before it can be viewed. If only new quarters
        ' are missing (NecessitaAggiornamento), the update is optional and answering No shows the
        ' current data.
        If Not m_conto_banca.IsConsistente() Then

            If MsgBox("Prima di visualizzare il conto storico complessivo è necessario procedere all'aggiornamento di quest'ultimo, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            Dispose_all_visuals()
            Disable_panels()

            If Not m_conto_banca.AggiornaConto(True) Then
                Enable_panels()
                Exit Sub
            End If

        ElseIf m_conto_banca.NecessitaAggiornamento() Then

            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo per tenere conto di questi trimestri?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then

                Dispose_all_visuals()
                Disable_panels()

                If Not m_conto_banca.AggiornaConto(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If

        End If

        Enable_panels()
        ' The button stays disabled while the account view exists, which stops a second view from
        ' opening. reset_visual_conto enables it again.
        visualizzazione_conto_Button.Enabled() = False
        m_form_conto = New Form_visual_conto(m_conto_banca)
        m_form_conto.Show(Me)

    End Sub

    Private Sub Aggiornamento_conto_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Aggiornamento_conto_Button.Click

        If MsgBox("Vuoi procedere all'aggiornamento del conto storico complessivo?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        Dispose_all_visuals()
        Disable_panels()

        ' The result of the update is not checked. Both calculators are marked as not computed in
        ' any case, because their results depended on the account as it was before.
        m_conto_banca.AggiornaConto(True)

        m_ricalcolatore.IsCalcolato = False
        m_calcolatore_banca.IsCalcolato = False

        Enable_panels()

    End Sub

    Private Sub dispose_visual_conto()

        ' The form is disposed only if one exists, and then the reference and button state are
        ' always reset.
        If Not IsNothing(m_form_conto) Then
            m_form_conto.Dispose()
        End If

        reset_visual_conto()

    End Sub

    ''' <summary>
    ''' Public, so it can be called from outside this form. It clears the reference and enables the
    ''' button again without disposing the form.
    ''' </summary>
    Public Sub reset_visual_conto()

        m_form_conto = Nothing
        visualizzazione_conto_Button.Enabled() = True

    End Sub

    Private Sub calcolo_banca_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles calcolo_banca_Button.Click

        ' Three cases: an inconsistent account needs an update first; a consistent account with
        ' new quarters offers an optional update; otherwise the user only confirms. In the first
        ' two cases the update prompt is the confirmation. In the second case, answering No still
        ' runs the calculation on the current account.
        If Not m_conto_banca.IsConsistente() Then

            If MsgBox("Prima di effettuare il calcolo bancario è necessario procedere all'aggiornamento del conto storico complessivo, vuoi continuare?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If

            Dispose_all_visuals()
            Disable_panels()

            If Not m_conto_banca.AggiornaConto(True) Then
                Enable_panels()
                Exit Sub
            End If

        ElseIf m_conto_banca.NecessitaAggiornamento() Then

            If MsgBox("Il conto storico complessivo è aggiornato ma ci sono nuovi trimestri che non sono stati precedentemente considerati. Vuoi prima aggiornare il conto storico complessivo, per tenere conto di questi nuovi trimestri, e poi effettuare il calcolo bancario?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, MSG0x0000) = MsgBoxResult.Yes Then

                Dispose_all_visuals()
                Disable_panels()

                If Not m_conto_banca.AggiornaConto(True) Then
                    Enable_panels()
                    Exit Sub
                End If
            End If
        Else
            If MsgBox("Vuoi procedere al calcolo bancario delle competenze?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, MSG0x0000) = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If

        Dispose_all_visuals()
        Disable_panels()

        ' The checked state of MenuItemBancaEnucleato is passed on, so the menu choice decides
        ' which mode the bank calculation uses.
        m_calcolatore_banca.calcolo_bancario(True, MenuItemBancaEnucleato.Checked, Nothing)

        Enable_panels()

    End Sub

    Private Sub calcolo_banca_parametri_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles calcolo_banca_parametri_Button.Click

        Dispose_all_visuals()

        ' The parameters dialog gets the bank calculator, the account and the recalculator
        ' together and is modal. It is disposed as soon as it closes.
        Dim form As New Form_parametri_calcolo_banca(m_calcolatore_banca, m_conto_banca, m_ricalcolatore)
        form.ShowDialog(Me)
        form.Dispose()
        form = Nothing

    End Sub

#End Region

End Class
