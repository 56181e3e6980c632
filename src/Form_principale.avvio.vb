' Starts the main window: it refuses a second running instance, shows a splash screen while the
' license is checked, and then builds the shared account, calculator and recalculator objects. The
' license type read at startup decides which group boxes and menu items Enable_panels turns on,
' and m_panels_enabled makes Enable_panels and Disable_panels run only when the state actually
' changes. inner_reset closes every child form and rebuilds the same objects in the same
' dependency order as Load. The child-form lists let per-quarter windows be disposed together or
' dropped one at a time.
Imports Microsoft.VisualBasic
Imports System
Imports AlvaVik.funzioni_generali
Imports AlvaVik.variabili_globali
Imports AlvaVik.stringhe_messaggi
Imports CGSecurity
Imports CGSecurity.Registry
Imports AlvaVik.Costanti
Imports System.Drawing.Printing
Imports System.Threading

Partial Public Class Form_principale
    Inherits System.Windows.Forms.Form

    Private WithEvents tempGrd As New System.Windows.Forms.DataGridView

    ''' <summary>
    ''' These lists track the open per-quarter child forms so that dispose_all_visuals can close
    ''' them all at once.
    ''' </summary>
    Private m_lista_form_visual_trimestre As New List(Of Form_visual_trimestre)
    Private m_lista_form_banca_trimestre As New List(Of Form_banca_trimestre)
    Private m_lista_form_ricalcolo_trimestre As New List(Of Form_ricalcolo_trimestre)
    ''' <summary>
    ''' These start at year 2000 and quarter 1, and inner_reset restores the same values.
    ''' </summary>
    Public last_anno As Integer = 2000
    Public last_quarto As Byte = 1

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' STATICS
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared m_TIPO_LICENZA As Byte = 0
    Private Shared m_FLAG_ABILITAZIONE_USURA As Boolean = False
    Public Shared FILE_SAVED As Boolean = True
    Private Shared MESSAGGIO_DATI_STORICI As Boolean = False

    Public ReadOnly Property tipo_licenza As Byte
        Get
            Return m_TIPO_LICENZA
        End Get
    End Property

    ''' <summary>
    ''' Stopping the timer after one tick is what ends the splash wait loop in Load.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
    End Sub

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form
        InitializeComponent()

        ' Aggiungere qualsiasi istruzione di inizializzazione dopo la chiamata a InitializeComponent().
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
            m_instance_already_running = True
        Else
            m_instance_already_running = False
            Timer1.Interval = SPLASHSCREEN_DISPLAY_TIME
            Timer1.Start()
            Form_splash.Show()
            Application.DoEvents()
        End If
    End Sub

    Private Sub Form_principale_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' If inner_exit returns False, the close is cancelled and the form stays open.
        If Not inner_exit() Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

        Private Sub Form_principale_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim INNER_CODICE As String = ""
            Dim REGERROR As Boolean
            Dim INNER_MESSAGE As String = ""
            If m_instance_already_running Then
                MsgBox("Un'istanza del software è già in esecuzione.", MsgBoxStyle.Information, MSG0x0000)
                Application.Exit()
                Exit Sub
            End If
            ' The Boolean result reports whether the check succeeded. m_TIPO_LICENZA, INNER_CODICE
            ' and INNER_MESSAGE are passed in and read afterwards.
            REGERROR = Registry.OnExec(True, m_TIPO_LICENZA, INNER_CODICE, INNER_MESSAGE)
            ' Because of AndAlso, Carica_soglie_usura runs only when the check succeeded and the
            ' license type is neither 0 nor 1. The 1 or 0 result converts to True or False.
            m_FLAG_ABILITAZIONE_USURA = If((REGERROR AndAlso m_TIPO_LICENZA <> 0 AndAlso m_TIPO_LICENZA <> 1 AndAlso funzioni_tabelle.Carica_soglie_usura), 1, 0)
            Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
            ' Carica_tassi_bot_legali is skipped entirely when the license check failed.
            TASSI_BOT_LEGALI_ABILITATI = If((REGERROR AndAlso funzioni_tabelle.Carica_tassi_bot_legali), 1, 0)
            ' DoEvents lets Timer1 tick while this loop waits, so the splash stays up for at least
            ' SPLASHSCREEN_DISPLAY_TIME even if the license check finishes early.
            Do While Timer1.Enabled
                Application.DoEvents()
                Thread.Sleep(100)
            Loop
            Form_splash.Close()
            ' Any failure other than the two expiry codes ends the program here. Success and the
            ' two expiry codes both fall through to the else branch.
            If Not REGERROR AndAlso Not (Registry.IsDeathtimeValidationError(INNER_CODICE) OrElse Registry.IsUltimatetimeValidationError(INNER_CODICE)) Then
                MsgBox("La licenza d'uso dell'applicazione non è valida, contattare il fornitore del software." & vbCrLf & vbCrLf & "Codice errore: " & INNER_CODICE, MsgBoxStyle.Critical, MSG0x0000)
                Application.Exit()
            Else
                If Registry.IsDeathtimeValidationError(INNER_CODICE) Then
                    ' With the license type forced to 0, Enable_panels below leaves only the exit
                    ' menu item usable.
                    m_TIPO_LICENZA = 0
                    MsgBox("Il periodo di validità della licenza d'uso dell'applicazione è terminato, generare i nuovi codici e contattare il fornitore del software.", MsgBoxStyle.Critical, MSG0x0000)
                ElseIf Registry.IsUltimatetimeValidationError(INNER_CODICE) Then
                    MsgBox("L'applicazione non può essere utilizzata dopo il " & Registry.ULTIMATE_TIME.ToString(DTFI.ShortDatePattern), MsgBoxStyle.Critical, MSG0x0000)
                    Application.Exit()
                ElseIf Not String.IsNullOrEmpty(INNER_MESSAGE) Then
                    MsgBox(INNER_MESSAGE, MsgBoxStyle.Exclamation, MSG0x0000)
                End If
                ' Order matters here: the calculator takes the account, and the recalculator takes
                ' both the account and the calculator.
                m_conto_banca = New dati_conto()
                m_calcolatore_banca = New calcolatore_banca(m_conto_banca)
                m_ricalcolatore = New ricalcolatore(m_conto_banca, m_calcolatore_banca)
                Inizializza_LUT_ORDINE_CAPITALIZZAZIONI()
                Inizializza_PARAMETRI_DATA_DISPONIBILE(m_conto_banca)
                NOME_DIRECTORY_CORRENTE = My.Computer.FileSystem.SpecialDirectories.Desktop.TrimEnd("\"c)
                NOME_FILE_CORRENTE = m_conto_banca.IDstringa
                ' Clearing the flag first guarantees that Enable_panels does not return early.
                m_panels_enabled = False
                Enable_panels()
                GeneraCodiceToolStripMenuItem.Enabled = True
                AggiornaLicenzaToolStripMenuItem.Enabled = True
                If Not IsNothing(My.Application.CommandLineArgs) AndAlso My.Application.CommandLineArgs.Count > 0 Then
                    ' Only the first command-line argument is opened.
                    inner_open(My.Application.CommandLineArgs(0))
                End If
                Me.Text = My.Application.Info.Title + CalcolaNomeIntestazione(True)
            End If
        End Sub

    Private Sub Disable_panels()
        ' The guard makes repeated calls do nothing until Enable_panels runs again.
        If Not m_panels_enabled Then
            Exit Sub
        End If
        Trimestre_GroupBox.Enabled = False
        Banca_GroupBox.Enabled = False
        Ricalcolo_GroupBox.Enabled = False
        AltreFunzioni_GroupBox.Enabled = False
        m_panels_enabled = False
        MenuPrincipale.Enabled = False
        Application.DoEvents()
    End Sub

    Private Sub Enable_panels()
        If m_panels_enabled Then
            Exit Sub
        End If
        ' For example, type 1 enables the quarter and other-functions boxes but not the bank or
        ' recalculation boxes. Type 3 or 4 enables all four boxes, and type 2 enables everything
        ' except recalculation.
        Trimestre_GroupBox.Enabled = Not (m_TIPO_LICENZA = 0)
        Banca_GroupBox.Enabled = Not (m_TIPO_LICENZA = 0) And Not (m_TIPO_LICENZA = 1)
        Ricalcolo_GroupBox.Enabled = (m_TIPO_LICENZA = 3) Or (m_TIPO_LICENZA = 4)
        AltreFunzioni_GroupBox.Enabled = Not (m_TIPO_LICENZA = 0)
        Usura_Button.Enabled = m_FLAG_ABILITAZIONE_USURA
        FileToolStripMenuItem.Enabled = True
        Dim l_item As Object
        For Each l_item In FileToolStripMenuItem.DropDownItems
            If TypeOf l_item Is ToolStripMenuItem Then
                With (TryCast(l_item, ToolStripMenuItem))
                    ' The comparison ignores case, so this item stays enabled under any license
                    ' type.
                    If (String.Compare(.Text, "Esci", True) = 0) Then
                        .Enabled = True        'POTREBBE SERVIRE COME "EMERGENZA"
                    Else
                        .Enabled = Not (m_TIPO_LICENZA = 0)
                    End If
                End With
            End If
        Next

        DatiStoriciToolStripMenuItem.Enabled = Not (m_TIPO_LICENZA = 0)
        m_panels_enabled = True
        MenuPrincipale.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub dispose_all_visuals()
        dispose_ricalcolo_trimestri()
        dispose_banca_trimestri()
        dispose_visual_trimestri()
        dispose_visual_conto()
        dispose_banca_conto()
        dispose_ricalcolo_conto()
        dispose_banca_usura()
    End Sub

    Public Sub dispose_visual_trimestri(Optional l_form As Form_visual_trimestre = Nothing)
        ' When the list is empty nothing happens, even if a specific form was passed.
        If Not IsNothing(m_lista_form_visual_trimestre) AndAlso m_lista_form_visual_trimestre.Count > 0 Then
            If IsNothing(l_form) Then
                Dim l_item As Form_visual_trimestre
                For Each l_item In m_lista_form_visual_trimestre
                    l_item.Dispose()
                Next
                m_lista_form_visual_trimestre.Clear()
            Else
                ' A form passed in is only removed from the list, and this method does not dispose
                ' it.
                m_lista_form_visual_trimestre.Remove(l_form)
            End If
        End If
    End Sub

    Public Sub dispose_banca_trimestri(Optional l_form As Form_banca_trimestre = Nothing)
        If Not IsNothing(m_lista_form_banca_trimestre) AndAlso m_lista_form_banca_trimestre.Count > 0 Then
            If IsNothing(l_form) Then
                Dim l_item As Form_banca_trimestre
                For Each l_item In m_lista_form_banca_trimestre
                    l_item.Dispose()
                Next
                m_lista_form_banca_trimestre.Clear()
            Else
                ' As with the visual list, a given form is removed without being disposed.
                m_lista_form_banca_trimestre.Remove(l_form)
            End If
        End If
    End Sub

    Public Sub dispose_ricalcolo_trimestri(Optional l_form As Form_ricalcolo_trimestre = Nothing)
        If Not IsNothing(m_lista_form_ricalcolo_trimestre) AndAlso m_lista_form_ricalcolo_trimestre.Count > 0 Then
            If IsNothing(l_form) Then
                Dim l_item As Form_ricalcolo_trimestre
                For Each l_item In m_lista_form_ricalcolo_trimestre
                    l_item.Dispose()
                Next
                m_lista_form_ricalcolo_trimestre.Clear()
            Else
                ' As with the other lists, the passed form is removed but not disposed here.
                m_lista_form_ricalcolo_trimestre.Remove(l_form)
            End If
        End If
    End Sub

    Private Sub dispose_banca_conto()
        If Not IsNothing(m_form_banca) Then
            m_form_banca.Dispose()
        End If
        ' The reset runs whether or not a bank form existed.
        reset_banca_conto()
    End Sub

    Private Sub dispose_ricalcolo_conto()
        If Not IsNothing(m_form_ricalcolo) Then
            m_form_ricalcolo.Dispose()
        End If
        reset_ricalcolo_conto()
    End Sub

    Private Sub dispose_banca_usura()
        If Not IsNothing(m_form_usura) Then
            m_form_usura.Dispose()
        End If
        ' The reset runs even when no usury form is open.
        reset_banca_usura(True)
    End Sub

    Private Sub inner_reset()
        dispose_all_visuals()
        ' The panel state is saved so that a reset started with disabled panels does not end up
        ' enabling them.
        Dim LOC_PANEL_STATE As Boolean = m_panels_enabled
        If LOC_PANEL_STATE Then
            Disable_panels()
        End If
        ' Marks the fresh, empty account as having no unsaved changes.
        FILE_SAVED = True
        last_anno = 2000
        last_quarto = 1
        ' The old objects are disposed before they are replaced. The replacements are built in the
        ' same order as in Load, each receiving the new account.
        m_conto_banca.Dispose()
        m_calcolatore_banca.Dispose()
        m_ricalcolatore.Dispose()
        m_conto_banca = Nothing
        m_conto_banca = New dati_conto()
        m_calcolatore_banca = Nothing
        m_calcolatore_banca = New calcolatore_banca(m_conto_banca)
        m_ricalcolatore = Nothing
        m_ricalcolatore = New ricalcolatore(m_conto_banca, m_calcolatore_banca)
        Inizializza_PARAMETRI_DATA_DISPONIBILE(m_conto_banca)
        MenuItemBancaEnucleato.Checked = False
        NOME_DIRECTORY_CORRENTE = My.Computer.FileSystem.SpecialDirectories.Desktop.TrimEnd("\"c)
        ' As in Load, the working directory is the desktop without a trailing backslash, and the
        ' file name comes from the new account's identifier.
        NOME_FILE_CORRENTE = m_conto_banca.IDstringa
        If LOC_PANEL_STATE Then
            Enable_panels()
        End If
        ' The title is rebuilt so that it reflects the new, unsaved account.
        Me.Text = My.Application.Info.Title + CalcolaNomeIntestazione(True)
    End Sub
End Class
