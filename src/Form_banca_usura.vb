' Declares the designer-managed half of a Windows Forms window: a tab control whose pages each
' hold one DataGridView, plus combo boxes, check boxes, buttons and labels. All of these are
' WithEvents fields, so handler methods of the class can attach to them with Handles clauses. Next
' to the controls, the class keeps a gestore_usura_datagrid field for each grid, the current
' dati_conto, a list of riga_condizioni_competenza, a ricalcolatore and a calcolatore_banca. It
' also keeps parallel arrays of dati_usura lists with Boolean validity flags, and a stato_usura
' value. Only Dispose holds logic: it releases the component container and then lets the base form
' clean up.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_banca_usura
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new control to one of these fields moves every
    ''' Handles-bound event handler to the new instance, so these fields should only be reassigned
    ''' with that in mind.
    ''' </summary>
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents usura1int_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents usura2_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura3_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents NomeConto_Label As System.Windows.Forms.Label
    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents usura2_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents usura1int_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents usura3_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents conto_usura_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents stampa_Button As System.Windows.Forms.Button
    Friend WithEvents usura1one_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura1one_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents usura4_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura4_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents caricamento_numeri_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents caricamento_competenze_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents formula_rettifiche_Label As System.Windows.Forms.Label
    Friend WithEvents formula_rettifiche_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents rettifica_competenze_Label As System.Windows.Forms.Label
    Friend WithEvents rettifica_competenze_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label_rettifica As System.Windows.Forms.Label
    Friend WithEvents rettifica_diretta_Button As System.Windows.Forms.Button
    Friend WithEvents rettifica_reset_Button As System.Windows.Forms.Button
    Friend WithEvents rettifiche_coerenti_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents rettifica_ricalcolo_Button As System.Windows.Forms.Button
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents rettifiche_coerenti_Label As System.Windows.Forms.Label
    Friend WithEvents soglie_modificate_Label As System.Windows.Forms.Label
    Friend WithEvents soglie_modificate_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents usura5_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura5_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents usura6_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura6_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents usura7_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents usura7_DataGrid As System.Windows.Forms.DataGridView

    '	-------------------------------------------------------------------------------
    '	gestore usura entrambe le banche
    '	-------------------------------------------------------------------------------


    Private m_gestore_usura1int As gestore_usura_datagrid
    Private m_gestore_usura1one As gestore_usura_datagrid ' o usura2 del sistema nuovo
    Private m_gestore_usura2 As gestore_usura_datagrid
    Private m_gestore_usura3 As gestore_usura_datagrid

    Private m_gestore_usura4 As gestore_usura_datagrid
    Private m_gestore_usura5 As gestore_usura_datagrid
    Private m_gestore_usura6 As gestore_usura_datagrid
    Private m_gestore_usura7 As gestore_usura_datagrid
    Private m_conto As dati_conto
    Private m_lista_fidi As List(Of riga_condizioni_competenza)
    Private m_ricalcolatore As ricalcolatore
    Private m_calcolatore_banca As calcolatore_banca

    ' stato vecchio calcolo banca
    Private m_old_banca_calcolato As Boolean
    Private m_old_enucleato_banca As Boolean

    ' stato nuovo sistema per soglie
    Private m_numeri_trimestrali() As List(Of dati_usura)
    ''' <summary>
    ''' Nothing in the declarations ties this flag array's length to m_numeri_trimestrali, so any
    ''' code that indexes both must size them together.
    ''' </summary>
    Private m_numeri_trimestrali_validi() As Boolean
    Private m_competenze_trimestrali() As List(Of dati_usura)
    Private m_competenze_trimestrali_validi() As Boolean
    Private m_stato_usura_corrente As stato_usura

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes MyBase.Dispose run even when disposing the component container
        ' throws, so the form's own handle and child controls are still released.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched; components is Nothing when the designer registered no
            ' components that need disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
