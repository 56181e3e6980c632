' Declares, as the designer-generated half of the partial main form class, the window's controls
' as Friend WithEvents fields, so event handlers elsewhere in the class can attach to them through
' Handles clauses. Beside the controls it keeps private references to four child forms, a
' dati_conto, a calcolatore_banca and a ricalcolatore. It also keeps two Boolean flags and a Byte,
' all of it state shared with the rest of the class. Dispose tears the form down in a fixed order:
' designer components first, then dispose_visual_trimestri and dispose_visual_conto, and the base
' Form last, which still runs if an earlier step throws.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_principale
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets a Handles clause bind to the control's events. Assigning a different
    ''' instance to the field moves those handlers to the new control automatically, and setting the
    ''' field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents Trimestre_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents visualizzazione_ricalcolo_trimestre_Button As System.Windows.Forms.Button
    Friend WithEvents visualizzazione_banca_trimestre_Button As System.Windows.Forms.Button
    Friend WithEvents visualizza_trimestre_Button As System.Windows.Forms.Button
    Friend WithEvents Inserisci_trimestre_Button As System.Windows.Forms.Button
    Friend WithEvents Ricalcolo_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ricalcolo_Button As System.Windows.Forms.Button
    Friend WithEvents calcolo_banca_Button As System.Windows.Forms.Button
    Friend WithEvents visualizzazione_conto_Button As System.Windows.Forms.Button
    Friend WithEvents Aggiornamento_conto_Button As System.Windows.Forms.Button
    Friend WithEvents ricalcolo_parametri_Button As System.Windows.Forms.Button
    Friend WithEvents calcolo_banca_parametri_Button As System.Windows.Forms.Button
    ''' <summary>
    ''' The menu items from here to the end of the block are declared the same way. Numbered
    ''' designer names such as ToolStripMenuItem1 must keep matching any Handles clause that refers
    ''' to them, or the handler no longer compiles against the field.
    ''' </summary>
    Friend WithEvents MenuPrincipale As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NuovoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApriToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualizzaGuidaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InformazioniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The two file dialogs are fields rather than locals, so one instance of each is reused, and
    ''' any settings made on it persist between openings for the life of the form.
    ''' </summary>
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Usura_Button As System.Windows.Forms.Button
    Friend WithEvents Banca_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents visualizza_ricalcolo_conto_Button As System.Windows.Forms.Button
    Friend WithEvents visualizza_banca_conto_Button As System.Windows.Forms.Button
    Friend WithEvents AltreFunzioni_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents reset_Button As System.Windows.Forms.Button
    Friend WithEvents save_Button As System.Windows.Forms.Button
    Friend WithEvents open_Button As System.Windows.Forms.Button
    ''' <summary>
    ''' A WinForms Timer raises Tick on the UI thread, so its handler can touch these controls
    ''' directly without marshalling through Invoke.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents DatiStoriciToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TassoLegaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TassoBOTACreditoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TassoBOTADebitoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SogliaUsuraContiOrdinariToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SogliaUsuraCordNonAffidatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SogliaUsuraContiAnticipiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolgieUsuraCMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InformazioniToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GeneraCodiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AggiornaLicenzaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EstrattoCompletoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InviaAStampanteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvaSuFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemBancaEnucleato As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RimuoviLicenzaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ModificaOpzioniToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RipristinaDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuDescrText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuVerbosa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbilitaMessaggiInserimentoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbilitaTooltipNelleCelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbilitaNotificheSecondarieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbilitaOpzioniAvanzateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SoglieTEGMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TEGMCordNonAffidatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TEGMContiAnticipiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


    ''' <summary>
    ''' Riferimento alla form di visualizzazione del conto
    ''' </summary>
    Private m_form_conto As Form_visual_conto
    ''' <summary>
    ''' Riferimento alla maschera del prospetto banca sul conto
    ''' </summary>
    Private m_form_banca As Form_banca_conto

    ''' <summary>
    ''' Riferimento alla maschera del ricalcolo prospetto sul conto
    ''' </summary>
    Private m_form_ricalcolo As Form_ricalcolo_conto
    ''' <summary>
    ''' Riferimento alla maschera per la visualizzazione delle soglie di tasso usurario
    ''' </summary>
    Private m_form_usura As Form_banca_usura

    ''' <summary>
    ''' Riferimento al conto del prospetto banca
    ''' </summary>
    Private m_conto_banca As dati_conto
#Region "Oggetti calcolatore banca e ricalcolatore"
    ''' <summary>
    ''' Riferimento all'oggetto utilizzato per gli aggiornamenti del prospetto banca
    ''' </summary>
    Private m_calcolatore_banca As calcolatore_banca

    ''' <summary>
    ''' Riferimento all'oggetto utilizzato per il ricalcolo degli interessi sul trimestre
    ''' </summary>
    Private m_ricalcolatore As ricalcolatore
#End Region
    ''' <summary>
    ''' Flag che determina se sono abilitati o disabilitati i panels con le funzionalità di editing
    ''' </summary>
    Private m_panels_enabled As Boolean

    ''' <summary>
    ''' Flag che determina se l'applicazione deve rimanere aperta anche senza form
    ''' </summary>
    Private m_instance_already_running As Boolean

    ''' <summary>
    ''' Tipo della valuta
    ''' </summary>
    Private m_tipo_valuta As Byte

    ''' <summary>
    ''' The debugger treats this method as non-user code and steps over it when Just My Code is
    ''' enabled.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally guarantees that MyBase.Dispose runs even if the components step or
        ' either of the following cleanup calls throws; the exception still propagates once the
        ' base disposal has finished.
        Try
            ' disposing is True only when reached through the public Dispose, not from
            ' finalization. components stays Nothing when the designer created no component that
            ' needed the container, hence the check before calling Dispose on it.
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' Unlike the components step, these two calls sit outside the disposing test, so they
            ' run on both the explicit and the finalization path. They come before the base
            ' disposal, while the form and its controls still exist.
            dispose_visual_trimestri(Nothing)
            dispose_visual_conto()
        Finally
            ' Base Form disposal comes last, releasing the window handle and its child controls
            ' only after the form's own cleanup above has completed or failed.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
