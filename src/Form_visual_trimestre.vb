' Declares the state and the Windows Forms controls of a form that works on one quarter of an
' account. The private fields hold a dati_trimestre, a dati_conto, a year and a quarter number,
' plus helper objects typed per grid and per text box. Most helper names repeat the name of a
' control (m_movimenti_datagrid beside movimenti_DataGrid, m_iniziale_TextBox beside
' iniziale_TextBox). The Friend WithEvents fields are the designer's controls, tab pages, split
' containers, tool tips and file dialogs. Dispose is the one method declared here, and it releases
' the designer container before the base form.
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form_visual_trimestre
    Inherits System.Windows.Forms.Form
    Private m_trimestre As dati_trimestre
    Private m_conto As dati_conto
    ''' <summary>
    ''' The two scalare-type fields share gestore_scalare_datagrid, and the three competenze fields
    ''' share gestore_competenze_datagrid, so one helper class serves more than one grid. A change
    ''' to either class affects every grid field declared with it.
    ''' </summary>
    Private m_movimenti_datagrid As gestore_movimenti_datagrid
    Private m_scalare_datagrid As gestore_scalare_datagrid
    Private m_residui_datagrid As gestore_scalare_datagrid
    Private m_tassi_debito_datagrid As gestore_competenze_datagrid
    Private m_tassi_credito_datagrid As gestore_competenze_datagrid
    Private m_CMS_datagrid As gestore_competenze_datagrid
    Private m_cartacee_datagrid As gestore_competenze_cartacee_datagrid
    ''' <summary>
    ''' Seven of these text-box helpers share gestore_valuta_TextBox, while the aliquota box alone
    ''' uses gestore_aliquota_TextBox, so the aliquota field follows its own helper type.
    ''' </summary>
    Private m_iniziale_TextBox As gestore_valuta_TextBox
    Private m_finale_TextBox As gestore_valuta_TextBox
    Private m_postergati_TextBox As gestore_valuta_TextBox
    Private m_aliquota_TextBox As gestore_aliquota_TextBox
    Private m_speseNoRicalc_TextBox As gestore_valuta_TextBox
    Private m_speseUsura_TextBox As gestore_valuta_TextBox
    Private m_tot_cartacee_TextBox As gestore_valuta_TextBox
    Private m_tot_spese_TextBox As gestore_valuta_TextBox
    ''' <summary>
    ''' Year and quarter are kept as two separate numbers, not as a date. Any code that builds a
    ''' period from them must combine both.
    ''' </summary>
    Private m_anno As Integer
    ''' <summary>
    ''' A Byte holds only 0 to 255. With VB's default integer checks, assigning a negative or larger
    ''' value raises an OverflowException instead of wrapping.
    ''' </summary>
    Private m_quarto As Byte

    ''' <summary>
    ''' The debugger treats this method as non-user code and steps over it by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the
        ' form's own handle and controls are still released.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched. Only the base is called on that path.
            If disposing Then
                ' The container may be Nothing, and the check skips the call in that case instead
                ' of raising a NullReferenceException.
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesta dal Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Several separate ToolTip components are declared, each named after the field or total it
    ''' belongs to. A tip set on one does not change the others.
    ''' </summary>
    Friend WithEvents inizialeToolTip As Windows.Forms.ToolTip
    Friend WithEvents postergatiToolTip As Windows.Forms.ToolTip
    Friend WithEvents aliquotaToolTip As Windows.Forms.ToolTip
    ''' <summary>
    ''' The save and open dialogs are shared instances kept for the life of the form, so a path
    ''' chosen in one use stays in the dialog's properties for the next.
    ''' </summary>
    Friend WithEvents SaveFileDialog As Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As Windows.Forms.OpenFileDialog
    Friend WithEvents SplitContainer5 As Windows.Forms.SplitContainer
    Friend WithEvents TabControl As Windows.Forms.TabControl
    Friend WithEvents movimenti_TabPage As Windows.Forms.TabPage
    Friend WithEvents scalare_TabPage As Windows.Forms.TabPage
    Friend WithEvents costi_TabPage As Windows.Forms.TabPage
    Friend WithEvents costi_SplitContainer As Windows.Forms.SplitContainer
    Friend WithEvents sub_costi_SplitContainer_A As Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As Windows.Forms.SplitContainer
    Friend WithEvents debitori_liquidazione_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents tassi_debito_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents SplitContainer2 As Windows.Forms.SplitContainer
    Friend WithEvents creditori_liquidazione_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents aliquota_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents tassi_credito_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents sub_costi_SplitContainer_B As Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As Windows.Forms.SplitContainer
    Friend WithEvents saldi_CMS_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label12 As Windows.Forms.Label
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents CMS_liquidazione_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents CMS_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents SplitContainer4 As Windows.Forms.SplitContainer
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents cartacee_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents NomeConto_Label As Windows.Forms.Label
    Friend WithEvents IDconto_Label As Windows.Forms.Label
    Friend WithEvents Label17 As Windows.Forms.Label
    Friend WithEvents data_conto_Label As Windows.Forms.Label
    Friend WithEvents Label15 As Windows.Forms.Label
    Friend WithEvents Label14 As Windows.Forms.Label
    Friend WithEvents trimestre_NumericUpDown As Windows.Forms.NumericUpDown
    Friend WithEvents Label_aliquota As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label_valuta As Windows.Forms.Label
    Friend WithEvents Label_inserimento As Windows.Forms.Label
    Friend WithEvents Salva_Button As Windows.Forms.Button
    Friend WithEvents Label10 As Windows.Forms.Label
    Friend WithEvents inconsistenteLabel As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label13 As Windows.Forms.Label
    Friend WithEvents anno_NumericUpDown As Windows.Forms.NumericUpDown
    Friend WithEvents label_B As Windows.Forms.Label
    Friend WithEvents label_A As Windows.Forms.Label
    Friend WithEvents Button_OK As Windows.Forms.Button
    Friend WithEvents SplitContainer7 As Windows.Forms.SplitContainer
    Friend WithEvents finale_TextBox As Windows.Forms.TextBox
    Friend WithEvents iniziale_TextBox As Windows.Forms.TextBox
    Friend WithEvents finale_Label As Windows.Forms.Label
    Friend WithEvents iniziale_Label As Windows.Forms.Label
    Friend WithEvents movimenti_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents dummy_Button As Windows.Forms.Button
    Friend WithEvents SplitContainer6 As Windows.Forms.SplitContainer
    Friend WithEvents main_scalare_SplitContainer As Windows.Forms.SplitContainer
    Friend WithEvents sub_residui_SplitContainer As Windows.Forms.SplitContainer
    Friend WithEvents residui_Label As Windows.Forms.Label
    Friend WithEvents residui_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents sub_scalare_SplitContainer As Windows.Forms.SplitContainer
    Friend WithEvents scalare_Label As Windows.Forms.Label
    Friend WithEvents scalare_DataGrid As Windows.Forms.DataGridView
    Friend WithEvents nothingLabel As Windows.Forms.Label
    Friend WithEvents speseNoRicalc_TextBox As Windows.Forms.TextBox
    Friend WithEvents speseToolTip As Windows.Forms.ToolTip
    Friend WithEvents usuraScalToolTip As Windows.Forms.ToolTip
    Friend WithEvents usuraMovToolTip As Windows.Forms.ToolTip
    Friend WithEvents usura_CheckBox As Windows.Forms.CheckBox
    Friend WithEvents stampa_Button As Windows.Forms.Button
    Friend WithEvents numMovimenti_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label19 As Windows.Forms.Label
    Friend WithEvents tot_cartacee_TextBox As Windows.Forms.TextBox
    Friend WithEvents tot_spese_TextBox As Windows.Forms.TextBox
    Friend WithEvents tot_spese_ToolTip As Windows.Forms.ToolTip
    Friend WithEvents tot_cartacee_ToolTip As Windows.Forms.ToolTip
    Friend WithEvents LabelConvenzioneRimessa As Windows.Forms.Label
    ''' <summary>
    ''' Radio buttons exclude one another only within the same parent container. The Panel a
    ''' RadioButton sits in therefore decides which choices it competes with, and moving one to
    ''' another panel changes which options can be checked together.
    ''' </summary>
    Friend WithEvents rettifiche_coincidenti_Panel As Windows.Forms.Panel
    Friend WithEvents rettifiche_additive_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents rettifiche_incrementali_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents rettifiche_coincidenti_Label As Windows.Forms.Label
    Friend WithEvents postergati_TextBox As Windows.Forms.TextBox
    Friend WithEvents postergati_Label As Windows.Forms.Label
    ''' <summary>
    ''' The operazione and valuta options form a pair. Whatever reads them must handle the case
    ''' where neither is checked, since the type does not require a default selection.
    ''' </summary>
    Friend WithEvents disponibilità_scalare_Panel As Windows.Forms.Panel
    Friend WithEvents disp_operazione_scalare_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents disp_valuta_scalare_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents Convenzione_disponibilità_Label As Windows.Forms.Label
    Friend WithEvents Convenzione_operazione_Label As Windows.Forms.Label
    ''' <summary>
    ''' Four date-choice radio buttons follow this panel, from data_valuta_RadioButton to
    ''' inizio_trimestre_data_scalare_RadioButton. Only one of them stays checked if all share this
    ''' panel as parent.
    ''' </summary>
    Friend WithEvents data_scalare_Panel As Windows.Forms.Panel
    Friend WithEvents data_valuta_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents DateTimePicker As Windows.Forms.DateTimePicker
    Friend WithEvents specifica_data_scalare_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents centro_trimestre_data_scalare_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents inizio_trimestre_data_scalare_RadioButton As Windows.Forms.RadioButton
    Friend WithEvents condizone_rimessa_scalare_Textbox As Windows.Forms.TextBox
    Friend WithEvents finale_controllo_Label As Windows.Forms.Label
    Friend WithEvents iniziale_controllo_Label As Windows.Forms.Label
    ''' <summary>
    ''' speseUsura_TextBox is paired by name with m_speseUsura_TextBox, which uses the same
    ''' gestore_valuta_TextBox type as the balance and total boxes.
    ''' </summary>
    Friend WithEvents speseUsura_TextBox As Windows.Forms.TextBox
    Friend WithEvents Label18 As Windows.Forms.Label
    Friend WithEvents Label21 As Windows.Forms.Label
    Friend WithEvents Label20 As Windows.Forms.Label
    Friend WithEvents Label16 As Windows.Forms.Label
End Class
